using static LibCommon.Helpers.FileSystem;

namespace DayzToolsInstaller
{
    /// <summary>The game's Steam install.</summary>
    internal static class Game
    {
        /// <summary>&lt;SteamPath&gt;\steamapps\common\DayZ, "" when Steam is not registered.</summary>
        internal static string Path => LibCommon.Helpers.Steam.GamePath("DayZ");

        /// <summary>The file version of the game's DayZ_x64.exe (0.0.0.0 when it has none).</summary>
        internal static int[] Version => FileSys.GetExeVersion2(System.IO.Path.Combine(Path, "DayZ_x64.exe"), FileSys.VersionType.FileVersion);
    }
}
