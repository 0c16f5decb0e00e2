using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Win32;
using Tests.LibCommon013;
using Xunit;

namespace Tests.Buldozer003 {
    /// <summary>
    /// 003's job through its Program.Main, run from install\Patches with the install path in HKCU as the
    /// suite's installer leaves it; a WinForms timer answers the Yes/No box.
    /// </summary>
    public class Buldozer003Tests : IDisposable {
        const string ToolsKey = @"Software\Bohemia Interactive\arma 3 tools";
        readonly LibCommon013Install install = new LibCommon013Install();
        readonly object savedPath = Registry.CurrentUser.OpenSubKey(ToolsKey)?.GetValue("path");
        readonly string defaultProject =
            Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "/Arma 3 Projects";

        public Buldozer003Tests() {
            SetPath(install.Root);
        }

        /// <summary>Flushed at once: Mono writes its registry to disk late, and the program reads it afresh.</summary>
        static void SetPath(object path) {
            using (var key = Registry.CurrentUser.CreateSubKey(ToolsKey)) {
                if (path == null) key.DeleteValue("path", false);
                else key.SetValue("path", path);
                key.Flush();
            }
        }

        public void Dispose() {
            SetPath(savedPath);
            if (Directory.Exists(defaultProject)) Directory.Delete(defaultProject, true);
            install.Dispose();
        }

        /// <summary>A project folder named in settings.ini as 004 writes it ([ProjectDrive]), holding a 64-bit buldozer.exe.</summary>
        string CustomProject() {
            var project = Path.Combine(install.Root, "P");
            Directory.CreateDirectory(project);
            var exe = new byte[128];
            exe[0] = (byte) 'M'; exe[1] = (byte) 'Z'; exe[60] = 64;
            exe[64] = (byte) 'P'; exe[65] = (byte) 'E';
            BitConverter.GetBytes((ushort) 0x8664).CopyTo(exe, 68);
            File.WriteAllBytes(Path.Combine(project, "buldozer.exe"), exe);
            File.WriteAllText(Path.Combine(install.Root, "settings.ini"),
                $"[ProjectDrive]\r\nUser=1\r\nPath={project}\r\n");
            return project;
        }

        /// <summary>Runs buldozer_x64's Main; the box, if shown, is answered with arg. Result: whether it was shown.</summary>
        static void RunMain() {
            AppDomain.CurrentDomain.SetData("result", Answer("Arma 3 Tools: Buldozer", (DialogResult) AppDomain.CurrentDomain.GetData("arg"),
                () => AppDomain.CurrentDomain.ExecuteAssemblyByName("buldozer_x64", new string[0])));
        }

        /// <summary>Runs action, answering each box with this title that it shows; whether one was shown.</summary>
        static bool Answer(string title, DialogResult answer, Action action) {
            var shown = false;
            using (var timer = new Timer { Interval = 100 }) {
                timer.Tick += (s, e) => {
                    foreach (var form in Application.OpenForms.Cast<Form>().ToList())
                        if (form.Text == title) { shown = true; form.DialogResult = answer; }
                };
                timer.Start();
                action();
            }
            return shown;
        }

        string WorkdriveLog => Path.Combine(install.Root, "workdrive", "workdrive.log");

        [Fact]
        public void Yes_UninstallsThenInstallsThroughWorkdrive() {
            var project = CustomProject();
            Assert.True((bool) install.Run(RunMain, DialogResult.Yes));
            Assert.Equal(new[] { "/uninstallBuldozer /y", "/installBuldozer /y" }, File.ReadAllLines(WorkdriveLog));
            var log = install.Log("patch");
            Assert.Contains("Project Drive source found: " + project, log);
            Assert.Contains("Buldozer patched", log);
        }

        /// <summary>The project folder saved in 004's settings window is the one 003 updates.</summary>
        [Fact]
        public void ProjectFolderSetInTheLaunchersSettings_IsTheOneUpdated() {
            var project = CustomProject();
            File.Delete(Path.Combine(install.Root, "settings.ini"));
            var tools = Launcher.Config.ToolsPath;
            if (LibCommon.Logger.Log == null) LibCommon.Logger.Log = log4net.LogManager.GetLogger("Tests");
            Launcher.Config.ToolsPath = install.Root;
            try {
                using (var settings = new Launcher.Forms.Settings()) {
                    settings.Show();
                    settings.Controls.Find("checkBoxDriveDefault", true).OfType<CheckBox>().Single().Checked = false;
                    settings.Controls.Find("textBoxDrivePath", true).Single().Text = project;
                    // The window checks both folders on closing; no game is installed here.
                    settings.Controls.Find("textBoxGamePath", true).Single().Text = project;
                    Assert.True(Answer("Restart Needed", DialogResult.No, settings.Controls.Find("buttonSave", true).OfType<Button>().Single().PerformClick));
                }
            } finally {
                File.SetAttributes(Launcher.Config.SettingsPath, FileAttributes.Normal);
                Launcher.Config.ToolsPath = tools;
                Launcher.Config.Update();
            }
            Assert.True((bool) install.Run(RunMain, DialogResult.Yes));
            Assert.Contains("Project Drive source found: " + project, install.Log("patch"));
        }

        [Fact]
        public void No_CancelsWithoutWorkdrive() {
            CustomProject();
            Assert.True((bool) install.Run(RunMain, DialogResult.No));
            Assert.False(File.Exists(WorkdriveLog));
            Assert.Contains("Patch canceled", install.Log("patch"));
        }

        [Fact]
        public void ThirtyTwoBitViewerInDefaultFolder_StopsWithoutAsking() {
            // A real 32-bit header: the program's own exe.
            Directory.CreateDirectory(defaultProject);
            File.Copy(Path.Combine(install.Patches, "buldozer_x64.exe"), Path.Combine(defaultProject, "buldozer.exe"));
            Assert.False((bool) install.Run(RunMain, DialogResult.Yes));
            Assert.False(File.Exists(WorkdriveLog));
            Assert.Contains("Buldozer.exe is not a 64bit executable", install.Log("patch"));
        }

        [Fact]
        public void MissingCustomAndDefaultFolder_StopsWithoutAsking() {
            File.WriteAllText(Path.Combine(install.Root, "settings.ini"), "[ProjectDrive]\nUser=1\nPath=/nowhere\n");
            Assert.False((bool) install.Run(RunMain, DialogResult.Yes));
            Assert.Contains("Project Drive source not found", install.Log("patch"));
        }
    }
}
