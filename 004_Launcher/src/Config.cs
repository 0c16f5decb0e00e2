using System;
using System.IO;
using LibCommon.Extension_methods;
using Microsoft.OneCode.Utilities;

namespace Launcher
{
    /// <summary>
    /// The launcher's settings: the install folders, and what Forms/Settings.cs keeps in
    /// <ToolsPath>\settings.ini ([Tools] Hide, Mount; [ProjectDrive] User, Path, Letter;
    /// [Game] User, Path). Update reads the file again; until then the values stay as set.
    /// </summary>
    internal static class Config
    {
        private const string SettingsFile = "settings.ini";
        private const string DefaultLetter = "P";

        /// <summary>The tools' install folder, without a trailing separator: the parent of the launcher's folder.</summary>
        internal static string ToolsPath = Directory.GetParent(AppDomain.CurrentDomain.BaseDirectory.TrimEnd('\\', '/')).FullName;

        /// <summary>The folder that holds one folder per tool, with a trailing separator.</summary>
        internal static string ToolsBinPath => ToolsPath + Path.DirectorySeparatorChar;

        internal static string SettingsPath => Path.Combine(ToolsPath, SettingsFile);

        internal static string WorkDriveLetter = DefaultLetter;

        internal static string WorkDirPath = DefaultWorkDirPath;

        internal static string GamePath = "";

        internal static int MountOnStartup { get; set; }

        internal static bool HideOnStartup { get; set; }

        private static string DefaultWorkDirPath =>
            Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "DayZ Projects");

        /// <summary>The game folder of the Steam install, "" when Steam is not registered.</summary>
        internal static string GetGamePathFromReg() => LibCommon.Helpers.Steam.GamePath("DayZ");

        internal static string IniGet(string section, string key, string defaultValue)
        {
            return NativeMethods.GetPrivateProfileStringW(section, key, SettingsPath, defaultValue);
        }

        /// <summary>False when the file is locked (read-only) or cannot be written.</summary>
        internal static bool IniSet(string section, string key, string value)
        {
            if (File.Exists(SettingsPath) && File.GetAttributes(SettingsPath).HasFlag(FileAttributes.ReadOnly))
                return false;
            return NativeMethods.WritePrivateProfileStringW(section, key, value, SettingsPath);
        }

        /// <summary>Makes settings.ini writable for a save.</summary>
        internal static void UnlockSettings()
        {
            if (File.Exists(SettingsPath))
                File.SetAttributes(SettingsPath, File.GetAttributes(SettingsPath) & ~FileAttributes.ReadOnly);
        }

        /// <summary>Makes settings.ini read-only again after a save.</summary>
        internal static void LockSettingFile()
        {
            if (File.Exists(SettingsPath))
                File.SetAttributes(SettingsPath, File.GetAttributes(SettingsPath) | FileAttributes.ReadOnly);
        }

        /// <summary>
        /// Reads settings.ini again. A drive or game folder of the user's own counts only while its
        /// User flag is set; otherwise the defaults apply (drive P: on Documents\DayZ Projects, the
        /// game from the Steam install).
        /// </summary>
        internal static void Update()
        {
            HideOnStartup = IniGet("Tools", "Hide", "0").ToBool();
            MountOnStartup = int.TryParse(IniGet("Tools", "Mount", "0"), out var mount) ? mount : 0;

            var userDrive = IniGet("ProjectDrive", "User", "0").ToBool();
            var letter = IniGet("ProjectDrive", "Letter", DefaultLetter);
            WorkDriveLetter = userDrive && !letter.IsNullOrEmpty() ? letter : DefaultLetter;
            WorkDirPath = userDrive ? IniGet("ProjectDrive", "Path", DefaultWorkDirPath) : DefaultWorkDirPath;

            GamePath = IniGet("Game", "User", "0").ToBool() ? IniGet("Game", "Path", "") : GetGamePathFromReg();
        }

        /// <summary>
        /// Copies settings.ini and the tools' registry key (as DayZTools.reg) into
        /// <ToolsPath>\Storage\Save.
        /// </summary>
        internal static void Export()
        {
            var save = Path.Combine(ToolsPath, "Storage", "Save");
            Directory.CreateDirectory(save);
            if (File.Exists(SettingsPath))
                File.Copy(SettingsPath, Path.Combine(save, SettingsFile), true);
            new Helpers.Tools.Registry().Export(Path.Combine(save, "DayZTools.reg"),
                $@"HKEY_CURRENT_USER\{LibCommon.Config.RegistryNode}DayZ Tools");
        }
    }
}
