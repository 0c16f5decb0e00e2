/*
 * Installs or removes a Workbench build in the game directory, driven by a manifest list file. Do
 * checks the game path and version, then always clears any earlier install listed in the game
 * directory's Workbench.lst. When installing, it then copies each listed entry from the install
 * directory's Workbench folder into the game directory, and copies the manifest there last. Both
 * passes skip the manifest's first line and blank lines, and store the exe's file version in the
 * shared Version property.
 */
using System;
using System.IO;
using System.Linq;
using LibCommon;
using LibCommon.Extension_methods;
using static LibCommon.Helpers.FileSystem;
using static LibCommon.Logger;

namespace DayzToolsInstaller
{
    internal class Workbench
    {
        /// <summary>
        /// Starts as four zeros; during an install Remove sets it from the game directory's exe,
        /// and Deploy then replaces it with the source exe's version.
        /// </summary>
        internal static int[] Version { get; set; } = new int[4];

        internal static void Do()
        {
            Init();

            if (Program.Install)
            {
                // Remove runs first so entries from the previous manifest are gone before the new
                // files land; since Program.Install is set, Remove skips calling Init again.
                Remove();
                Deploy();
            }
            else
            {
                Remove();
            }
        }

        private static void Init()
        {
            if (Game.Path.IsNullOrEmpty())
                Error.Throw(Error.Type.GameDirectoryIsNullOrEmpty);
            if (!Game.Path.IsDirectory())
                Error.Throw(Error.Type.GameDirNotADirectory);
            if (Game.Version.IsNullOrEmpty())
                Error.Throw(Error.Type.GameVersionIsNullOrEmpty);

            Log.Info($"Game Path: {Game.Path}");
            // Aggregate puts a dot after every part, so parts 1,2,3,4 log as "1.2.3.4." with a
            // trailing dot.
            Log.Info($"Game Vers: {Game.Version.Aggregate("", (current, i) => current + $"{i}.")}");
        }

        private static void Deploy()
        {
            var wbSrc = $@"{Config.InstallDir}\Workbench\";
            var lstPath = $@"{Config.InstallDir}\Workbench.lst";

            Version = FileSys.GetExeVersion2($"{wbSrc}workbenchApp.exe", FileSys.VersionType.FileVersion);
            Log.Info($"{wbSrc}workbenchApp.exe");
            Log.Info($"Workbench Vers: {Version.Aggregate("", (current, i) => current + $"{i}.")}");

            if (!lstPath.IsFile())
                Error.Throw(Error.Type.WbNoInstallFile);

            var lines = File.ReadAllLines(lstPath);

            if (lines.Length == 0)
                Error.Throw(Error.Type.GenericError);

            // The copy loop below starts at index 1 and treats the first line as a header, so a
            // manifest with fewer than two lines is rejected.
            if (lines.Length <= 1)
                Error.Throw(Error.Type.GenericError);

            // The size total includes the first line and counts only entries that are files, so
            // listed directories add nothing to it.
            var installSize = lines.Select(file => $@"{wbSrc}{file}")
                .Where(filePath => filePath.IsFile())
                .Aggregate(0d, (current, filePath) => current + filePath.ToFileInfo().Length);

            Log.Info($"Workbench size: {installSize.FormatSize()}");
            
            for (var i = 1; i < lines.Length; i++)
            {
                var line = lines[i];
                if (string.IsNullOrWhiteSpace(line))
                    continue;
                var srcPath = $@"{wbSrc}{line}";
                if (srcPath.IsFile())
                {
                    // Existing files in the game directory are overwritten.
                    FileSys.FileCopy(srcPath, $@"{Game.Path}\{line}", true);
                }
                else if (srcPath.IsDirectory())
                {
                    FileSys.DirectoryCopy(srcPath, $@"{Game.Path}\{line}", false);
                }
                else
                {
                    Log.Warn($"{lines[i]} [NOK]");
                    continue;
                }

                Log.Info($"{lines[i]} [OK]");
            }
            
            // The manifest is copied into the game directory so a later Remove knows what to
            // delete.
            FileSys.FileCopy(lstPath, $@"{Game.Path}\Workbench.lst", true);
            Log.Info("Workbench Deployed");
        }

        private static void Remove()
        {
            if (Program.Install)
                Log.Info("Removing previous install...");
            else
                Init();

            // The version is read before the manifest check, so it is logged even when nothing is
            // removed.
            Version = FileSys.GetExeVersion2($@"{Game.Path}\workbenchApp.exe", FileSys.VersionType.FileVersion);
            Log.Info($"Workbench Vers: {Version.Aggregate("", (current, i) => current + $"{i}.")}");

            var lstPath = $@"{Game.Path}\Workbench.lst";

            // With no manifest in the game directory, nothing is deleted and "Workbench Removed"
            // is not logged.
            if (!lstPath.IsFile() && !Program.Install)
                return;
            
            if (!lstPath.IsFile() && Program.Install)
                return;

            var lines = File.ReadAllLines(lstPath);
            var installSize = lines.Where(file => $@"{Game.Path}\{file}".IsFile())
                .Aggregate(0d, (current, file) => current + $@"{Game.Path}\{file}".ToFileInfo().Length);

            Log.Info($"Workbench size: {installSize.FormatSize()}");

            for (var i = 1; i < lines.Length; i++)
            {
                var line = lines[i];
                if (string.IsNullOrWhiteSpace(line))
                    continue;
                var filePath = $@"{Game.Path}\{line}";

                if (filePath.IsFile())
                    File.Delete(filePath);
                else if (filePath.IsDirectory())
                    Directory.Delete(filePath, true);
                else
                {
                    Log.Warn($"{lines[i]} [NOK]");
                    continue;
                }

                Log.Info($"{lines[i]} [OK]");
            }
            
            File.Delete(lstPath);
            // The file is checked again after deletion so the log shows whether it is really gone.
            if (lstPath.IsFile())
                Log.Warn($"{lstPath} [NOK]");
            else
                Log.Info($"{lstPath} [OK]");

            Log.Info("Workbench Removed");
        }
    }
}
