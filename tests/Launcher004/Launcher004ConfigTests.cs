/*
 * Checks how Config turns settings.ini values into its properties. Some values take effect after
 * Update, others only once a User flag opts in, and a locked file makes IniSet report failure.
 */
using System.IO;
using Launcher;
using Xunit;

namespace Tests.Launcher004
{
    /// <summary>How Config reads and guards settings.ini.</summary>
    public class Launcher004ConfigTests : Launcher004Base
    {
        [Fact]
        public void DefaultsHoldUntilTheUserFlagsAreSet()
        {
            var projects = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal), "DayZ Projects");
            // With nothing set, the drive letter is P, the work folder is DayZ Projects under the
            // user's documents, the game folder comes from Steam, and mount and hide are off.
            Assert.Equal(("P", projects, Game, 0, false), (Config.WorkDriveLetter, Config.WorkDirPath, Config.GamePath, Config.MountOnStartup, Config.HideOnStartup));

            foreach (var (section, key, value) in new[] { ("ProjectDrive", "Letter", "R"), ("ProjectDrive", "Path", Work), ("Game", "Path", Root),
                         ("Tools", "Mount", "1"), ("Tools", "Hide", "1") })
                Assert.True(Config.IniSet(section, key, value));
            // After Update, Mount and Hide apply at once. The letter, path and game path keep
            // their defaults because no User flag is set yet.
            Config.Update();
            Assert.Equal(("P", projects, Game, 1, true), (Config.WorkDriveLetter, Config.WorkDirPath, Config.GamePath, Config.MountOnStartup, Config.HideOnStartup));

            Config.IniSet("ProjectDrive", "User", "1");
            Config.IniSet("Game", "User", "1");
            Config.Update();
            Assert.Equal(("R", Work, Root), (Config.WorkDriveLetter, Config.WorkDirPath, Config.GamePath));
        }

        [Fact]
        public void ALockedFileRefusesWritesUntilUnlocked()
        {
            Config.IniSet("Tools", "Hide", "0");
            Config.LockSettingFile();
            Assert.False(Config.IniSet("Tools", "Hide", "1"));
            Config.UnlockSettings();
            Assert.True(Config.IniSet("Tools", "Hide", "1"));
            // The key is looked up as "hide" yet finds the value written as "Hide", so lookups
            // ignore case.
            Assert.Equal("1", Config.IniGet("Tools", "hide", ""));
        }
    }
}
