using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Launcher;
using Microsoft.Win32;
using Xunit;
using MainForm = Launcher.Forms.Main;

namespace Tests.Launcher004
{
    /// <summary>The launcher's jobs, from its main window as the program shows it.</summary>
    public class Launcher004Tests : Launcher004Base
    {
        private static void Tick(MainForm main) =>
            typeof(MainForm).GetMethod("statusTick_Tick", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(main, new object[] { null, null });

        [Fact]
        public void StatusPanelShowsToolsWorkbenchAndDriveWithTheirTips()
        {
            File.WriteAllText(Path.Combine(Game, "DayZ_x64.exe"), "game");
            WritePbo(Path.Combine(Game, "dta", "scripts.pbo"), "1.23.456");
            WritePbo(Path.Combine(Tools, "Workbench", "dta", "scripts.pbo"), "1.23.457");
            using (var main = new MainForm())
            {
                main.Show();
                var info = Get<ToolTip>(main, "toolTipInfo");
                var error = Get<ToolTip>(main, "toolTipError");
                Label tools = Get<Label>(main, "labelToolsStatus"), wb = Get<Label>(main, "labelWorkbenchStatus"), drive = Get<Label>(main, "labelWorkDriveStatus");
                Assert.Equal(new[] { "Y", "Y", "N" }, new[] { tools.Text, wb.Text, drive.Text });
                Assert.Contains("Game: 1.23.456", info.GetToolTip(wb));
                Assert.Contains("Workbench: 1.23.457", info.GetToolTip(wb));
                Assert.StartsWith("The Project Drive 'P' isn't mounted.", error.GetToolTip(drive));

                File.Delete(Path.Combine(Tools, "Workbench", "workbenchApp.exe"));
                Registry.CurrentUser.DeleteSubKeyTree(ToolsKey);
                Tick(main);
                Assert.Equal(new[] { "N", "N" }, new[] { tools.Text, wb.Text });
                Assert.Equal("Unable to retrieve information from the workbench executable", error.GetToolTip(wb));
                Assert.Equal("", info.GetToolTip(wb));

                File.Delete(Path.Combine(Game, "DayZ_x64.exe"));
                Tick(main);
                Assert.Equal("Unable to retrieve information from the game executable", error.GetToolTip(wb));
            }
        }

        [Fact]
        public void ToolButtonsStartTheirProgramsInTheirFoldersWithTheirOwnArguments()
        {
            using (var main = new MainForm())
            {
                main.Show();
                // The mount leaves its arguments behind; no later launch may take them on.
                Click(main, "mountDrivePToolStripMenuItem");
                Assert.Single(Logged(StubLog(@"Workdrive\Workdrive.exe")));
                foreach (var (button, exe) in new[] {
                    ("buttonWorkbench", @"Workbench\workbenchApp.exe"), ("buttonObjectBuilder", @"ObjectBuilder\ObjectBuilder.exe"),
                    ("buttonAddonBuilder", @"AddonBuilder\AddonBuilder.exe"), ("buttonTerrainBuilder", @"TerrainBuilder\TerrainBuilder.exe"),
                    ("buttonTerrrainProcessor", @"TerrainProcessor\TerrainProcessor.exe"), ("buttonPublisher", @"Publisher\Publisher.exe"),
                    ("buttonCeEditor", @"CeEditor\CeEditor.exe"), ("buttonBankRev", @"PboUtils\BankRevGui.exe"),
                    ("buttonImageToPaa", @"ImageToPAA\ImageToPAAGui.exe"), ("buttonTexView", @"ImageToPAA\TexView.exe"),
                    ("buttonBrivaVia", @"BrivaVia\BrivaVia.exe") })
                {
                    Click(main, button);
                    var folder = Path.GetDirectoryName(Path.Combine(Tools, exe.Replace('\\', Path.DirectorySeparatorChar)));
                    Assert.Equal(new[] { folder + "|" }, Logged(StubLog(exe)));
                }
            }
        }

        [Fact]
        public void ToolsMenuMountsExtractsMakesRulesOpensAPromptAndExports()
        {
            var cmdLog = Path.Combine(Install, "Windows", "bin", "cmd.log");
            var cmdBefore = File.Exists(cmdLog) ? File.ReadAllLines(cmdLog).Length : 0;
            Config.IniSet("Tools", "Hide", "0");
            using (var main = new MainForm())
            {
                main.Show();
                Click(main, "mountDrivePToolStripMenuItem");
                Logged(StubLog(@"Workdrive\Workdrive.exe"));
                Click(main, "extractGameDataToolStripMenuItem");
                Assert.Equal(new[] { $"{Tools}/Workdrive|/y /Silent /nowarnings /mount P: {Config.WorkDirPath}", $"{Tools}/Workdrive|/ExtractGameData" },
                    Logged(StubLog(@"Workdrive\Workdrive.exe"), 2));

                Assert.True(Answer("OK", () => Click(main, "generalBinMakeRulesToolStripMenuItem")));
                Assert.Equal(new[] { $"{Tools}/_Deploy|/binMakeRules /parent=Launcher /silent" }, Logged(StubLog(@"_Deploy\Installer.exe")));
                File.Delete(Path.Combine(Tools, "_Deploy", "Installer.exe"));
                Assert.False(Answer("OK", () => Click(main, "generalBinMakeRulesToolStripMenuItem")), "no rules without the installer");

                Click(main, "openCmdInToolsToolStripMenuItem");
                Assert.Equal(Tools + "|", Logged(cmdLog, cmdBefore + 1).Last());

                Assert.True(Answer("Yes", () => Click(main, "exportSettingsToolStripMenuItem")));
                var save = Path.Combine(Tools, "Storage", "Save");
                Assert.Equal(File.ReadAllText(Config.SettingsPath), File.ReadAllText(Path.Combine(save, "settings.ini")));
                Assert.Contains($"\"path\"=\"{Tools}\"", File.ReadAllText(Path.Combine(save, "DayZTools.reg")));
            }
        }

        [Fact]
        public void TheInfoBoxShownAfterAnExportClosesOnReturn()
        {
            using (var main = new MainForm())
            {
                main.Show();
                Assert.True(Answer("Yes", () => Click(main, "exportSettingsToolStripMenuItem")));
                var box = Application.OpenForms.OfType<Launcher.Forms.DialogBox>().Single();
                box.AcceptButton.PerformClick();
                Assert.True(box.IsDisposed);
            }
        }

        [Fact]
        public void ViewMenuOpensTheToolsWorkGameLogAndUserDataFolders()
        {
            var userData = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "DayZ");
            Directory.CreateDirectory(userData);
            Config.IniSet("ProjectDrive", "User", "1");
            Config.IniSet("ProjectDrive", "Path", Work);
            Config.Update();
            using (var main = new MainForm())
            {
                main.Show();
                var opened = Explorer(() =>
                {
                    foreach (var item in new[] { "toolsDirectoryToolStripMenuItem", "wdToolStripMenuItem", "gameDirectoryToolStripMenuItem",
                                 "toolsLogsToolStripMenuItem", "gameLogsToolStripMenuItem" })
                    {
                        Click(main, item);
                        Thread.Sleep(300);
                    }
                }, 5);
                Assert.Equal(new[] { Tools, Work, Game, Path.Combine(Tools, "Logs"), userData }.OrderBy(p => p),
                    opened.Select(p => p.Replace('\\', '/')).OrderBy(p => p));
            }
        }

        [Fact]
        public void SettingsApplyWritesTheFileAndStartUpEntryAndOffersARestart()
        {
            const string run = @"Software\Microsoft\Windows\CurrentVersion\Run";
            using (var settings = new Launcher.Forms.Settings())
            {
                settings.Show();
                Get<CheckBox>(settings, "checkBoxDriveDefault").Checked = false;
                Get<TextBox>(settings, "textBoxDrivePath").Text = Work;
                Get<ComboBox>(settings, "comboBoxDriveLetter").Text = @"Q:\";
                Get<RadioButton>(settings, "mountTools").Checked = true;
                Get<CheckBox>(settings, "checkBoxRunOnStartup").Checked = true;
                Get<CheckBox>(settings, "checkBoxHide").Checked = true;
                Assert.True(Answer("No", () => Click(settings, "buttonSave")));
            }
            Assert.Equal(new[] { "1", "1", "1", Work, "Q" }, new[] { ("Tools", "Hide"), ("Tools", "Mount"), ("ProjectDrive", "User"),
                ("ProjectDrive", "Path"), ("ProjectDrive", "Letter") }.Select(k => Config.IniGet(k.Item1, k.Item2, "")));
            Assert.Equal(("Q", Work, 1, true), (Config.WorkDriveLetter, Config.WorkDirPath, Config.MountOnStartup, Config.HideOnStartup));
            Assert.True(File.GetAttributes(Config.SettingsPath).HasFlag(FileAttributes.ReadOnly));
            Assert.EndsWith("DayZToolsLauncher.exe\"", (string) Registry.CurrentUser.OpenSubKey(run).GetValue("DayZ Tools Launcher"));

            using (var settings = new Launcher.Forms.Settings())
            {
                settings.Show();
                Get<CheckBox>(settings, "checkBoxRunOnStartup").Checked = false;
                Click(settings, "buttonSave");
            }
            Assert.Null(Registry.CurrentUser.OpenSubKey(run).GetValue("DayZ Tools Launcher"));
        }

        [Fact]
        public void HideShowHelpAndQuit()
        {
            using (var main = new MainForm())
            {
                main.Show();
                Click(main, "hideToolStripMenuItem");
                Assert.True(MainForm.Hidden);
                Assert.False(main.Visible);
                Assert.Equal("Show", Get<ToolStripMenuItem>(main, "hideToolStripMenuItem1").Text);
                typeof(MainForm).GetMethod("notifyIcon_MouseDoubleClick", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(main, new object[] { null, null });
                Assert.False(MainForm.Hidden);
                Assert.True(main.Visible);

                Assert.Equal(new[] { Path.Combine(Tools, "Docs", "License") }, Explorer(() => Click(main, "licenseToolStripMenuItem")).Select(p => p.Replace('\\', '/')));
                Assert.True(Answer("OK", () => Click(main, "aboutDayZToolsToolStripMenuItem")));
            }

            // Quit ends the message loop of its own thread, so it runs on one of its own.
            var closed = false;
            var quit = new Thread(() =>
            {
                var main = new MainForm();
                main.Show();
                Click(main, "quitToolStripMenuItem");
                closed = main.IsDisposed;
            });
            quit.SetApartmentState(ApartmentState.STA);
            quit.Start();
            Assert.True(quit.Join(20000));
            typeof(Launcher.Program).GetField("_exiting", BindingFlags.Static | BindingFlags.NonPublic).SetValue(null, false);
            Assert.True(closed);
        }
    }
}
