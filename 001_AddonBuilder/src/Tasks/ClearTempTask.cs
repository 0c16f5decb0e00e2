/*
 * Deletes the temp directory by sending it to the Recycle Bin, with dialogs shown only on errors,
 * and reports result 0.
 */
using System.IO;
using log4net;
using Microsoft.VisualBasic.FileIO;

namespace AddonBuilder.Tasks {
    class ClearTempTask : BuildTask<BuildTaskResult<int>> {
        private static readonly ILog Logger = log4net.LogManager.GetLogger("ClearTempTask");
        private static readonly ILog UserLogger = LogManager.GetLogger("user");

        private string TempDir { get; set; }


        public ClearTempTask(string tempDir) {
            TempDir = tempDir;
        }

        protected override BuildTaskResult<int> ExecuteImpl(object state) {
            UserLogger.InfoFormat("Clearing temp folder. [temp=]={0}", TempDir);
            // A missing directory is skipped, so the task succeeds with result 0 even when there
            // is nothing to clear.
            if (Directory.Exists(TempDir)) { FileSystem.DeleteDirectory(TempDir, UIOption.OnlyErrorDialogs, RecycleOption.SendToRecycleBin); }

            UserLogger.Info("Done.");
            return new BuildTaskResult<int> {Result = 0};
        }
    }
}
