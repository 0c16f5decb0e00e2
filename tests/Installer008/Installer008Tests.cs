using System;
using System.IO;
using DayzToolsInstaller;
using Microsoft.Win32;
using Xunit;

namespace Tests.Installer008
{
    /// <summary>
    /// Installs the Workbench files named in a temporary install folder's Workbench.lst into a game
    /// folder found through Steam's registry value, and removes them again.
    /// </summary>
    public class Installer008Tests : IDisposable
    {
        private const string SteamKey = @"Software\Valve\Steam";
        private readonly string _root = Path.Combine(Path.GetTempPath(), "i008-" + Guid.NewGuid().ToString("N"));
        private readonly string _installDir = LibCommon.Config.InstallDir;
        private readonly object _steamPath = Registry.CurrentUser.OpenSubKey(SteamKey)?.GetValue("SteamPath");
        private readonly string _game;
        private readonly string _source;

        public Installer008Tests()
        {
            if (LibCommon.Logger.Log == null) LibCommon.Logger.Log = log4net.LogManager.GetLogger("Tests");
            _source = Path.Combine(_root, "tools");
            _game = Path.Combine(_root, "steam", "steamapps", "common", "DayZ");
            Directory.CreateDirectory(_game);
            Directory.CreateDirectory(Path.Combine(_source, "Workbench", "dta"));
            File.WriteAllText(Path.Combine(_source, "Workbench", "workbenchApp.exe"), "wb");
            File.WriteAllText(Path.Combine(_source, "Workbench", "dta", "scripts.pbo"), "scripts");
            File.WriteAllLines(Path.Combine(_source, "Workbench.lst"), new[] { "Workbench", "workbenchApp.exe", "dta", "missing.dll" });
            LibCommon.Config.InstallDir = _source;
            Registry.CurrentUser.CreateSubKey(SteamKey).SetValue("SteamPath", Path.Combine(_root, "steam"));
        }

        public void Dispose()
        {
            LibCommon.Config.InstallDir = _installDir;
            Program.Install = true;
            using (var steam = Registry.CurrentUser.CreateSubKey(SteamKey))
                if (_steamPath == null) steam.DeleteValue("SteamPath", false); else steam.SetValue("SteamPath", _steamPath);
            Directory.Delete(_root, true);
        }

        [Fact]
        public void InstallCopiesTheListedFilesAndTheListIntoTheGame()
        {
            Program.Install = true;
            Workbench.Do();

            Assert.Equal("wb", File.ReadAllText(Path.Combine(_game, "workbenchApp.exe")));
            Assert.Equal("scripts", File.ReadAllText(Path.Combine(_game, "dta", "scripts.pbo")));
            Assert.True(File.Exists(Path.Combine(_game, "Workbench.lst")));
            Assert.False(File.Exists(Path.Combine(_game, "Workbench")), "line 0 is the list's title");
        }

        [Fact]
        public void RemoveDeletesWhatTheKeptListNamesAndLeavesTheRest()
        {
            Program.Install = true;
            Workbench.Do();
            File.WriteAllText(Path.Combine(_game, "DayZ_x64.exe"), "game");

            Program.Install = false;
            Workbench.Do();

            Assert.False(File.Exists(Path.Combine(_game, "workbenchApp.exe")));
            Assert.False(Directory.Exists(Path.Combine(_game, "dta")));
            Assert.False(File.Exists(Path.Combine(_game, "Workbench.lst")));
            Assert.True(File.Exists(Path.Combine(_game, "DayZ_x64.exe")));
        }

        [Fact]
        public void RemoveSkipsABlankLineOfTheKeptList()
        {
            Program.Install = true;
            Workbench.Do();
            File.WriteAllText(Path.Combine(_game, "DayZ_x64.exe"), "game");
            File.WriteAllLines(Path.Combine(_game, "Workbench.lst"), new[] { "Workbench", "", "workbenchApp.exe" });

            Program.Install = false;
            Workbench.Do();

            Assert.False(File.Exists(Path.Combine(_game, "workbenchApp.exe")));
            Assert.True(File.Exists(Path.Combine(_game, "DayZ_x64.exe")));
        }

        [Fact]
        public void InstallStopsOnAMissingGameOrList()
        {
            File.Delete(Path.Combine(_source, "Workbench.lst"));
            Program.Install = true;
            Assert.Equal(Error.Type.WbNoInstallFile, Assert.Throws<Error>(() => Workbench.Do()).Kind);

            Registry.CurrentUser.CreateSubKey(SteamKey).DeleteValue("SteamPath", false);
            Assert.Equal(Error.Type.GameDirectoryIsNullOrEmpty, Assert.Throws<Error>(() => Workbench.Do()).Kind);

            Registry.CurrentUser.CreateSubKey(SteamKey).SetValue("SteamPath", Path.Combine(_root, "nosteam"));
            Assert.Equal(Error.Type.GameDirNotADirectory, Assert.Throws<Error>(() => Workbench.Do()).Kind);
        }
    }
}
