using System;
using System.IO;

namespace Tests.LibCommon013 {
    /// <summary>
    /// A temporary install root laid out as the suite's (Patches\ with the program and its libraries,
    /// workdrive\ with the stand-in). Code that calls LibCommon.Main.Init runs in an AppDomain of its own
    /// based in Patches\, so Config.Init and the static paths of Tools.WorkDrive start fresh each time.
    /// </summary>
    sealed class LibCommon013Install : IDisposable {
        static readonly string Bin = AppDomain.CurrentDomain.BaseDirectory;
        public readonly string Root = Path.Combine(Path.GetTempPath(), "install-" + Guid.NewGuid().ToString("N"));
        public string Patches => Path.Combine(Root, "Patches");

        public LibCommon013Install() {
            Directory.CreateDirectory(Patches);
            Directory.CreateDirectory(Path.Combine(Root, "workdrive"));
            foreach (var file in Directory.GetFiles(Bin, "*.dll"))
                File.Copy(file, Path.Combine(Patches, Path.GetFileName(file)));
            File.Copy(Path.Combine(Bin, "buldozer_x64.exe"), Path.Combine(Patches, "buldozer_x64.exe"));
            File.Copy(Path.Combine(Bin, "workdrive.exe"), Path.Combine(Root, "workdrive", "workdrive.exe"));
        }

        /// <summary>
        /// Runs callback in a new AppDomain from Patches\ (also the current folder), with "arg" set to arg,
        /// and returns what it leaves in "result".
        /// </summary>
        public object Run(CrossAppDomainDelegate callback, object arg = null) {
            var domain = AppDomain.CreateDomain("install", null, new AppDomainSetup { ApplicationBase = Patches });
            var cwd = Environment.CurrentDirectory;
            Environment.CurrentDirectory = Patches;
            try {
                domain.SetData("arg", arg);
                domain.DoCallBack(callback);
                return domain.GetData("result");
            } finally {
                Environment.CurrentDirectory = cwd;
                AppDomain.Unload(domain);
            }
        }

        public string Log(string app) =>
            File.ReadAllText(Directory.GetFiles(Path.Combine(Root, "logs"), app + ".*.rpt")[0]);

        public void Dispose() {
            try { Directory.Delete(Root, true); } catch (IOException) { }
        }
    }
}
