/*
 * Copies the whole source directory tree into the temp directory, overwriting files with the same
 * names.
 */
using log4net;
using Microsoft.VisualBasic.FileIO;
using System;

namespace AddonBuilder.Tasks {
    class CopyToTemp : BuildTask<BuildTaskResult<int>> {
        private static readonly ILog _userLogger = LogManager.GetLogger("user");

        public string Source { get; set; }

        public string TempDir { get; set; }


        public CopyToTemp(string source, string tempDir) {
            Source = source;
            TempDir = tempDir;
        }

        protected override BuildTaskResult<int> ExecuteImpl(object state) {
            try {
                _userLogger.Info("Copying to temp...");
                // The third argument enables overwriting.
                FileSystem.CopyDirectory(Source, TempDir, true);
                _userLogger.Info("Copy done.");
                return new BuildTaskResult<int>();
            } catch (Exception e) {
                _userLogger.Info("Copy failed.");
                return new BuildTaskResult<int>() { Result = -1, Exception = e };
            }
        }
    }
}
