/*
 * Tests LibCommon's INI readers and writers, Config.IniGet and Config.IniSet, and Main.Init. xUnit
 * builds a new instance for each test, so each test gets its own temporary folder, which Dispose
 * deletes. The Config test swaps Config.InstallDir and Logger.Log for the duration of the test and
 * restores them afterwards. Main.Init runs through LibCommon013Install, in a separate AppDomain
 * whose base is a copied install root.
 */
using System;
using System.IO;
using LibCommon;
using log4net;
using Microsoft.OneCode.Utilities;
using Xunit;

namespace Tests.LibCommon013 {
    /// <summary>The rules LibCommon's jobs rest on: the INI calls, Config.IniGet/IniSet, Main.Init.</summary>
    public class LibCommon013Tests : IDisposable {
        readonly string dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ini-" + Guid.NewGuid().ToString("N"))).FullName;
        string Ini => Path.Combine(dir, "settings.ini");

        public void Dispose() => Directory.Delete(dir, true);

        [Fact]
        public void IniRead_MatchesSectionAndKeyIgnoringCase_TrimsAndUnquotes_ElseDefault() {
            // The section header carries spaces and lower case, the key has surrounding spaces and
            // a quoted value, and an [Other] section holds a Path key that must not leak into
            // [P_Drive].
            File.WriteAllText(Ini, "[Other]\nPath=wrong\n\n[ p_drive ]\n P_DRIVEPATH = \"C:\\My Projects\" \nEmpty=\n");
            Assert.Equal(@"C:\My Projects", NativeMethods.GetPrivateProfileStringW("P_Drive", "P_DrivePath", Ini, "d"));
            Assert.Equal("", NativeMethods.GetPrivateProfileStringW("P_Drive", "Empty", Ini, "d"));
            // Path exists only under [Other], so the lookup in P_Drive falls back to the default.
            Assert.Equal("d", NativeMethods.GetPrivateProfileStringW("P_Drive", "Path", Ini, "d"));
            Assert.Equal("d", NativeMethods.GetPrivateProfileStringW("P_Drive", "P_DrivePath", Ini + ".missing", "d"));
        }

        [Fact]
        public void IniWrite_ReplacesKey_AddsKeyToItsSection_AddsSection_KeepsTheRest() {
            File.WriteAllText(Ini, "; note\n[A]\nx=1\n\n[B]\ny=2\n");
            // "a" finds [A] regardless of case, and the key is rewritten in the caller's spelling,
            // so "x=1" becomes "X=3".
            Assert.True(NativeMethods.WritePrivateProfileStringW("a", "X", "3", Ini));
            Assert.True(NativeMethods.WritePrivateProfileStringW("A", "z", "4", Ini));
            Assert.True(NativeMethods.WritePrivateProfileStringW("C", "w", "5", Ini));
            // The new key z lands after A's last key and before the blank line. The new section
            // [C] is appended at the end with no blank line before it. The comment line stays.
            Assert.Equal(new[] { "; note", "[A]", "X=3", "z=4", "", "[B]", "y=2", "[C]", "w=5" }, File.ReadAllLines(Ini));
        }

        [Fact]
        public void ConfigIni_UsesSettingsIniUnderInstallDir_MissingFileGivesDefaultAndIsNotCreated() {
            // These are statics shared by every test in the process, so the finally block puts
            // them back.
            var (installDir, log) = (Config.InstallDir, Logger.Log);
            Config.InstallDir = dir;
            Logger.Log = log ?? LogManager.GetLogger("");
            try {
                // With no settings.ini, the two-argument IniGet returns "undefined". IniSet
                // reports false and does not create the file.
                Assert.Equal("undefined", Config.IniGet("P_Drive", "P_DriveUser"));
                Assert.False(Config.IniSet("P_Drive", "P_DriveUser", "1"));
                Assert.False(File.Exists(Ini));

                // Once the file exists, even empty, IniSet succeeds.
                File.WriteAllText(Ini, "");
                Assert.True(Config.IniSet("P_Drive", "P_DriveUser", "1"));
                Assert.Equal("1", Config.IniGet("P_Drive", "P_DriveUser", "", ""));
                Assert.Equal("", Config.IniGet("P_Drive", "P_DrivePath", "", ""));
            } finally {
                (Config.InstallDir, Logger.Log) = (installDir, log);
            }
        }

        /// <summary>Main.Init twice in a fresh AppDomain; result: InstallDir and App7Z after it.</summary>
        static void InitTwice() {
            // "arg" is set by LibCommon013Install.Run before the callback runs.
            var root = (string) AppDomain.CurrentDomain.GetData("arg");
            LibCommon.Main.Init("tests", root, root + @"\logs\");
            // This second call names a different root. The result still shows the first root, so
            // only the first Init sets the folders; App7Z becomes root + \Libs\7za\.
            LibCommon.Main.Init("tests", root + @"\other", root + @"\logs\");
            AppDomain.CurrentDomain.SetData("result", new[] { Config.InstallDir, Config.App7Z });
        }

        [Fact]
        public void MainInit_SetsInstallDirAndToolFoldersOnce_AndLogsUnderLogPath() {
            using (var install = new LibCommon013Install()) {
                // InitTwice is static, so the delegate carries no test instance into the other
                // domain.
                var result = (string[]) install.Run(InitTwice, install.Root);
                Assert.Equal(new[] { install.Root, install.Root + @"\Libs\7za\" }, result);
                // Init wrote its log under Root\logs as tests.*.rpt.
                Assert.Contains("Logger initialized", install.Log("tests"));
            }
        }
    }
}
