using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Win32;
using Launcher;
using Xunit;

namespace Tests.Launcher004
{
    /// <summary>
    /// A temporary tools folder with the launcher's layout, each tool being the recording stand-in
    /// (stubs/launched), a game folder registered as Steam's, and install/Windows (explorer, cmd,
    /// regedit) on the PATH. Everything is put back afterwards.
    /// </summary>
    public abstract class Launcher004Base : IDisposable
    {
        protected static readonly string Install = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "install"));
        protected static readonly string ExplorerLog = Path.Combine(Install, "Windows", "bin", "explorer.log");
        private const string SteamKey = @"Software\Valve\Steam";
        protected const string ToolsKey = @"Software\Bohemia Interactive\DayZ Tools";
        private readonly string _path = Environment.GetEnvironmentVariable("PATH");
        private readonly string _toolsPath = Config.ToolsPath;
        private readonly object _steam = Registry.CurrentUser.OpenSubKey(SteamKey)?.GetValue("SteamPath");
        protected readonly string Root = Path.Combine(Path.GetTempPath(), "l004-" + Guid.NewGuid().ToString("N"));
        protected readonly string Tools;
        protected readonly string Game;
        protected readonly string Work;

        protected Launcher004Base()
        {
            if (LibCommon.Logger.Log == null) LibCommon.Logger.Log = log4net.LogManager.GetLogger("Tests");
            Tools = Path.Combine(Root, "DayZ Tools");
            Game = Path.Combine(Root, "steam", "steamapps", "common", "DayZ");
            Work = Path.Combine(Root, "work");
            var stub = Path.Combine(Install, "Workbench", "workbenchApp.exe");
            foreach (var exe in new[] { @"Workbench\workbenchApp.exe", @"ObjectBuilder\ObjectBuilder.exe", @"AddonBuilder\AddonBuilder.exe",
                         @"TerrainBuilder\TerrainBuilder.exe", @"TerrainProcessor\TerrainProcessor.exe", @"Publisher\Publisher.exe",
                         @"CeEditor\CeEditor.exe", @"PboUtils\BankRevGui.exe", @"ImageToPAA\ImageToPAAGui.exe", @"ImageToPAA\TexView.exe",
                         @"BrivaVia\BrivaVia.exe", @"Workdrive\Workdrive.exe", @"_Deploy\Installer.exe", @"ImageToPAA\ImageToPAA.exe" })
            {
                var to = Path.Combine(Tools, exe.Replace('\\', Path.DirectorySeparatorChar));
                Directory.CreateDirectory(Path.GetDirectoryName(to));
                File.Copy(stub, to);
            }
            foreach (var dir in new[] { Game, Work, Path.Combine(Tools, "Logs"), Path.Combine(Tools, "Docs", "License") })
                Directory.CreateDirectory(dir);
            Environment.SetEnvironmentVariable("PATH", Path.Combine(Install, "Windows") + Path.PathSeparator + _path);
            Registry.CurrentUser.CreateSubKey(SteamKey).SetValue("SteamPath", Path.Combine(Root, "steam"));
            using (var tools = Registry.CurrentUser.CreateSubKey(ToolsKey)) tools.SetValue("path", Tools);
            Config.ToolsPath = Tools;
            Config.Update();
        }

        public void Dispose()
        {
            foreach (Form f in Application.OpenForms.Cast<Form>().ToArray()) f.Dispose();
            Environment.SetEnvironmentVariable("PATH", _path);
            using (var steam = Registry.CurrentUser.CreateSubKey(SteamKey))
                if (_steam == null) steam.DeleteValue("SteamPath", false); else steam.SetValue("SteamPath", _steam);
            Registry.CurrentUser.DeleteSubKeyTree(ToolsKey, false);
            Config.ToolsPath = _toolsPath;
            Config.Update();
            Launcher.Forms.Main.Hidden = false;
            if (File.Exists(Config.SettingsPath)) File.SetAttributes(Config.SettingsPath, FileAttributes.Normal);
            foreach (var f in Directory.GetFiles(Root, "*", SearchOption.AllDirectories)) File.SetAttributes(f, FileAttributes.Normal);
            Directory.Delete(Root, true);
        }

        protected static T Get<T>(object o, string field) =>
            (T) o.GetType().GetField(field, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(o);

        protected static void Click(object form, string item)
        {
            var c = Get<object>(form, item);
            if (c is ToolStripItem t) t.PerformClick(); else ((Button) c).PerformClick();
        }

        /// <summary>The lines a stand-in logged beside itself ("cwd|args"), waiting for count of them.</summary>
        protected static string[] Logged(string log, int count = 1)
        {
            for (var i = 0; i < 150 && (!File.Exists(log) || File.ReadAllLines(log).Length < count); i++) Thread.Sleep(100);
            return File.Exists(log) ? File.ReadAllLines(log) : new string[] { };
        }

        protected string StubLog(string exe) => Path.Combine(Tools, Path.ChangeExtension(exe, ".log").Replace('\\', Path.DirectorySeparatorChar));

        /// <summary>Lines explorer's stand-in logs while action runs.</summary>
        protected static string[] Explorer(Action action, int count = 1)
        {
            var before = File.Exists(ExplorerLog) ? File.ReadAllLines(ExplorerLog).Length : 0;
            action();
            return Logged(ExplorerLog, before + count).Skip(before).ToArray();
        }

        /// <summary>
        /// Clicks the button with this text in the next window that shows one (a message box or a
        /// dialog) while action runs on this thread's message loop; false when none showed.
        /// </summary>
        protected static bool Answer(string button, Action action)
        {
            var timer = new System.Windows.Forms.Timer { Interval = 200 };
            var clicked = false;
            timer.Tick += (s, e) =>
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().ToArray())
                {
                    var b = All(f).OfType<Button>().FirstOrDefault(x => x.Visible && x.Text.Replace("&", "") == button);
                    if (b == null) continue;
                    timer.Stop();
                    clicked = true;
                    b.PerformClick();
                    return;
                }
            };
            timer.Start();
            action();
            timer.Dispose();
            return clicked;
        }

        private static IEnumerable<Control> All(Control c) => c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(All(x)));

        /// <summary>A PBO whose header carries this version.</summary>
        protected static void WritePbo(string path, string version)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            using (var w = new BinaryWriter(File.Create(path)))
            {
                w.Write((byte) 0);
                w.Write(0x56657273u);
                w.Write(new byte[16]);
                foreach (var s in new[] { "prefix", "scripts", "version", version, "" })
                    w.Write(Encoding.UTF8.GetBytes(s + "\0"));
            }
        }
    }
}
