/*
 * A WPF application base class. On construction it picks a per-user local app-data folder, hooks
 * unhandled exceptions so the whole inner-exception chain is logged and a minidump is written to
 * that folder, and logs details about the environment, rendering capability and Visual C++
 * runtimes. A subclass calls EnsureOneInstance to claim a named event keyed by its app id. A later
 * process that finds the event already exists raises AnotherInstanceAlreadyRunning, tries to focus
 * the other process's main window, and exits. Subclasses extend the startup log through
 * LogAdditionalStartupInfo and LogDynamicLibraryInfo.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Security.Cryptography;
using System.Threading;
using System.Windows;
using System.Windows.Media;
using log4net;
using Utils;

namespace SharedResources
{
    public class ApplicationBase : Application
    {
        /// <summary>
        /// Pairs a display label with a pixel shader version. LogSystemInformation casts each Major
        /// and Minor to short to query hardware and software support.
        /// </summary>
        private static readonly List<Tuple<string, Version>> DirectXPixelShaderVersions = new List<Tuple<string, Version>>
        {
            Tuple.Create("DirectX 9", new Version(2, 0)),
            Tuple.Create("DirectX 9c", new Version(3, 0)),
            Tuple.Create("DirectX 10", new Version(4, 0)),
            Tuple.Create("DirectX 10.1", new Version(4, 1)),
            Tuple.Create("DirectX 11.0", new Version(5, 0))
        };

        /// <summary>
        /// Used as the name of the system-wide event in EnsureOneInstance, so every process built
        /// with the same id contends for the same event.
        /// </summary>
        private readonly string _appId;
        /// <summary>
        /// Always ends with a directory separator, so a file name can be appended directly, as the
        /// minidump path does.
        /// </summary>
        private readonly string _appDataPath;

        /// <summary>
        /// Kept open for the life of the process, because the named event exists only while some
        /// handle to it is open.
        /// </summary>
        private EventWaitHandle _singleInstanceEvent;
        protected ILog Logger { get; private set; }

        public event EventHandler<InstanceAlreadyRunningEventArgs> AnotherInstanceAlreadyRunning;

        public bool IsActive { get; private set; }

        protected override void OnActivated(EventArgs e)
        {
            IsActive = true;
            base.OnActivated(e);
        }

        protected override void OnDeactivated(EventArgs e)
        {
            IsActive = false;
            base.OnDeactivated(e);
        }

        protected ApplicationBase(string appName, string appId)
        {
            _appId = appId;
            // The logger is named after the runtime type, so a subclass logs under its own class
            // name.
            Logger = LogManager.GetLogger(GetType().Name);

            AppDomain.CurrentDomain.UnhandledException += CurrentDomain_UnhandledException;

            // If GetAppDataLocal throws (for example, a null appName fails at Trim), the folder is
            // named after the entry assembly's file name instead. The calling assembly is used
            // when there is no entry assembly.
            try
            {
                _appDataPath = GetAppDataLocal(appName);
            }
            catch (Exception)
            {
                Assembly startingApplication = Assembly.GetEntryAssembly() ?? Assembly.GetCallingAssembly();
                _appDataPath = GetAppDataLocal(Path.GetFileNameWithoutExtension(startingApplication.Location));
            }

            LogSystemInformation();
        }

        private string GetAppDataLocal(string applicationDataDirName)
        {
            string appData = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
            // Trim only strips leading and trailing backslashes, so an appName of "\MyApp\" gives
            // the LocalApplicationData path + "\MyApp\".
            return appData + Path.DirectorySeparatorChar + applicationDataDirName.Trim('\\') + Path.DirectorySeparatorChar;
        }

        private void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
        {
            Logger.Fatal("Caught unhandled exception:\n");
            Logger.Fatal(e.ExceptionObject);

            // ExceptionObject need not be an Exception; in that case the cast yields null and the
            // loop is skipped.
            var exception = e.ExceptionObject as Exception;
            while (exception != null && exception.InnerException != null)
            {
                Logger.Fatal("Inner exception of previous exception:\n");
                Logger.Fatal(exception.InnerException);
                exception = exception.InnerException;
            }

            // This already runs on the crash path, so failures while writing the dump are logged
            // and swallowed rather than rethrown.
            try
            {
                Directory.CreateDirectory(_appDataPath);
                // The dump name is the entry assembly name, an underscore, and the UTC time
                // formatted yyyy-MM-dd_HH-mm-ss, followed by ".mdmp".
                MiniDump.SaveMiniDump(_appDataPath + Path.GetFileNameWithoutExtension(Assembly.GetEntryAssembly().Location) + "_" + DateTime.UtcNow.ToString("yyyy-MM-dd_HH-mm-ss") + ".mdmp");
            }
            catch (Exception exc)
            {
                Logger.Error(exc);
            }
        }

        public void DisableSingleInstance()
        {
            // Releases this process's handle. Once no handle remains open, a newly starting
            // instance creates the event afresh and keeps running.
            if (_singleInstanceEvent != null) _singleInstanceEvent.Close();
        }

        protected void EnsureOneInstance()
        {
            bool createdNew;
            // The event is manual-reset and starts unsignalled. createdNew is false when another
            // process already has an event with this name open.
            _singleInstanceEvent = new EventWaitHandle(false, EventResetMode.ManualReset, _appId, out createdNew);

            if (createdNew)
            {
                _singleInstanceEvent.Set();
                return;
            }

            LocateAndActivateOtherWindow();
            Logger.Info("Another instance is already running.");
            // Exits with code 0, so a duplicate launch ends quietly instead of being reported as a
            // failure.
            Environment.Exit(0);
        }

        private void LocateAndActivateOtherWindow()
        {
            // Matches by process name, not by app id. A Length of 1 means only this process was
            // found, so no event is raised and no window is activated.
            Process[] processes = Process.GetProcessesByName(Process.GetCurrentProcess().ProcessName);
            if (processes.Length <= 1) return;

            EventHandler<InstanceAlreadyRunningEventArgs> handler = AnotherInstanceAlreadyRunning;
            if (handler != null) handler(this, new InstanceAlreadyRunningEventArgs());

            // Takes the first process whose id differs from ours. A MainWindowHandle of zero means
            // that process has no main window to bring forward, so activation is skipped.
            Process otherInstance = processes.FirstOrDefault(p => p.Id != Process.GetCurrentProcess().Id);
            if (otherInstance != null && otherInstance.MainWindowHandle != IntPtr.Zero)
            {
                WindowFocusHelper.ActivateProcessMainWindow(otherInstance);
            }
        }

        private void LogSystemInformation()
        {
            try
            {
                Logger.InfoFormat("Current dir: {0}", Environment.CurrentDirectory);
                Logger.InfoFormat("Command line: {0}", Environment.CommandLine);
                Logger.InfoFormat("OS Version: {0}", Environment.OSVersion);
                Logger.InfoFormat("OS 64bit: {0}", Environment.Is64BitOperatingSystem);
                Logger.InfoFormat("Process 64bit: {0}", Environment.Is64BitProcess);
                Logger.InfoFormat("Personal dir: {0}", Environment.GetFolderPath(Environment.SpecialFolder.Personal));
                Logger.InfoFormat("Local App Data dir: {0}", Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData));
                Logger.InfoFormat("Compatibility flags: {0}", Environment.GetEnvironmentVariable("__COMPAT_LAYER") ?? "-");
                // The tier number sits in the high word, so a Tier of 0x20000 logs as 2 (0x20000).
                Logger.InfoFormat("Render Capability - Tier: {0} (0x{1})", RenderCapability.Tier >> 16, RenderCapability.Tier.ToString("X"));
                Logger.InfoFormat("Render Capability - Max Hardware Texture Size: {0}", RenderCapability.MaxHardwareTextureSize);
                foreach (Tuple<string, Version> shaderProfile in DirectXPixelShaderVersions)
                    Logger.InfoFormat("Render Capability - PS {0} ({1}): HW = {2}, SW = {3}", shaderProfile.Item2.ToString(2), shaderProfile.Item1,
                                      RenderCapability.IsPixelShaderVersionSupported((short)shaderProfile.Item2.Major, (short)shaderProfile.Item2.Minor),
                                      RenderCapability.IsPixelShaderVersionSupportedInSoftware((short)shaderProfile.Item2.Major, (short)shaderProfile.Item2.Minor));

                // Because this subscription is inside the try block, it is skipped if any earlier
                // logging line throws.
                RenderCapability.TierChanged += RenderCapabilityOnTierChanged;
            }
            catch (Exception exc)
            {
                Logger.WarnFormat("Error occured when detecting system info: {0}", exc);
            }

            // A separate try block, so a failure reading the registry does not suppress the system
            // information already logged, and the reverse.
            try
            {
                var prerequirementsVerifier = new PrerequirementsVerifier(new WindowsRegistryReader());
                PrerequirementsStatus redistributables = prerequirementsVerifier.DetectPrerequirements();
                Logger.InfoFormat("Visual C++ 2010 Runtime installed: {0} (version {1})", redistributables.VisualCRuntime2010_X86_Installed, redistributables.VisualCRuntime2010_X86_Version);
                Logger.InfoFormat("Visual C++ 2012 Runtime installed: {0} (version {1}, is from DevDiv: {2})", redistributables.VisualCRuntime2012_X86_Installed, redistributables.VisualCRuntime2012_X86_Version, redistributables.IsVisualCRuntime2012_X86_IsDevDiv);
                Logger.InfoFormat("Visual C++ 2013 Runtime installed: {0} (version {1}, is from DevDiv: {2})", redistributables.VisualCRuntime2013_X86_Installed, redistributables.VisualCRuntime2013_X86_Version, redistributables.IsVisualCRuntime2013_X86_IsDevDiv);
            }
            catch (Exception exc)
            {
                Logger.WarnFormat("Error occured when detecting prerequirements: {0}", exc);
            }

            // Called from the base constructor, so the derived class's constructor body has not
            // yet run when its override executes.
            LogAdditionalStartupInfo(Logger);
        }

        /// <summary>
        /// Hook for subclasses to add their own startup log lines. The base implementation logs
        /// nothing.
        /// </summary>
        protected virtual void LogAdditionalStartupInfo(ILog logger)
        { }

        /// <summary>
        /// A relative dll path resolves against the current directory. Pass skipSha as true to
        /// avoid reading and hashing the whole file.
        /// </summary>
        protected void LogDynamicLibraryInfo(string dll, bool skipSha = false)
        {
            try
            {
                if (File.Exists(dll))
                {
                    string fullPath = Path.GetFullPath(dll);
                   

                    FileVersionInfo info = FileVersionInfo.GetVersionInfo(dll);
                    string sha = skipSha ? "Skiped" : CalculateShaHashForFile(dll);

                    // The placeholders are out of argument order: {4} is the SHA argument, and it
                    // appears last in the message text.
                    Logger.InfoFormat("DLL name: {0}; Full path = {1}; File version = {2}; Company = {3}; Product version = {5}; Product name = {6}; File description = {7}, SHA = {4}", dll, fullPath, info.FileVersion,
                                      info.CompanyName, sha, info.ProductVersion, info.ProductName, info.FileDescription);
                }
                else
                    Logger.InfoFormat("DLL name: {0}; Not found.", dll);
            }
            catch (Exception exc)
            {
                // Any failure, including one while hashing, is logged here instead of propagating
                // to the caller.
                Logger.ErrorFormat("DLL name: {0}; Exception = {1}", dll, exc);
            }
        }

        private static string CalculateShaHashForFile(string file)
        {
            using (FileStream stream = File.OpenRead(Path.GetFullPath(file)))
            {
                var sha = new SHA1Managed();
                byte[] checksum = sha.ComputeHash(stream);
                // Produces uppercase hex with no separators: 40 characters for SHA-1's 20 bytes.
                return BitConverter.ToString(checksum).Replace("-", String.Empty);
            }
        }

        private void RenderCapabilityOnTierChanged(object sender, EventArgs e)
        {
            // Logs the raw Tier value. Unlike the startup line, it is not shifted to show only the
            // tier number.
            Logger.InfoFormat("Render Capability - Tier has changed: {0}", RenderCapability.Tier);
        }
    }
}
