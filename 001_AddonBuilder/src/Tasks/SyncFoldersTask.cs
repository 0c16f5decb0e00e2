using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using log4net;
using Utils.IO;

namespace AddonBuilder.Tasks
{
    /// <summary>
    /// Copies the source files that match the whitelist patterns (the -include list) into the temp
    /// folder, in the same layout, so they are packed as they are. A file already in temp is only
    /// replaced when the source copy is newer.
    /// </summary>
    class SyncFoldersTask : BuildTask<BuildTaskResult<int>>
    {
        private static readonly ILog UserLogger = LogManager.GetLogger("user");

        public string TempDir { get; private set; }
        public string SourceDir { get; private set; }
        public IEnumerable<string> WhiteList { get; private set; }

        public SyncFoldersTask(string tempDir, string sourceDir, IEnumerable<string> whiteList)
        {
            TaskHelper.CheckDir(sourceDir);
            TempDir = tempDir;
            SourceDir = sourceDir;
            WhiteList = whiteList;
        }

        protected override BuildTaskResult<int> ExecuteImpl(object state)
        {
            UserLogger.Info("Copying whitelisted files ...");
            var source = SourceDir.TrimEnd(Path.DirectorySeparatorChar);
            var files = FileSystemUtils.EnumerateFiles(source, WhiteList.Where(p => !string.IsNullOrWhiteSpace(p)), SearchOption.AllDirectories);
            foreach (var file in files)
            {
                if (CancelationPending) return new BuildTaskResult<int> { Cancelled = true };
                var target = Path.Combine(TempDir, file.Substring(source.Length + 1));
                if (File.Exists(target) && File.GetLastWriteTimeUtc(target) >= File.GetLastWriteTimeUtc(file)) continue;
                Directory.CreateDirectory(Path.GetDirectoryName(target));
                File.Copy(file, target, true);
                UserLogger.InfoFormat(" - {0}", file);
            }
            UserLogger.Info("Done.");
            return new BuildTaskResult<int>();
        }
    }
}
