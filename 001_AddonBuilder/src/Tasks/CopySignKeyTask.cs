/*
 * Moves the addon's public key file from its source path to a destination path, replacing any file
 * already there. The constructor requires a non-empty source and a non-empty rooted destination,
 * and the move creates the destination folder before replacing the file.
 */
using System;
using System.IO;
using log4net;
using Utils;

namespace AddonBuilder.Tasks {
    class CopySignKeyTask : BuildTask<BuildTaskResult<int>> {
        private static readonly ILog Logger = log4net.LogManager.GetLogger("CopySignKeyTask");
        private static readonly ILog UserLogger = log4net.LogManager.GetLogger("user");

        public string SourceFile { get; private set; }
        public string DestinationFile { get; private set; }

        public CopySignKeyTask(string sourceFile, string destinationFile) {
            if (string.IsNullOrEmpty(sourceFile)) throw new ArgumentException("sourceFile");
            SourceFile = sourceFile;
            Logger.DebugFormat("[SourceFile]={0}", SourceFile);
            if (string.IsNullOrEmpty(destinationFile)) throw new ArgumentException("destinationFile");
            if (!Path.IsPathRooted(destinationFile)) throw new ArgumentException("destinationFile");
            DestinationFile = destinationFile;
            Logger.DebugFormat("[DestinationFile]={0}", DestinationFile);
        }

        /// <summary>
        /// Sealed, so subclasses cannot change how the key is moved.
        /// </summary>
        protected sealed override BuildTaskResult<int> ExecuteImpl(object state) {
            UserLogger.InfoFormat("Copying addon public key. [source]={0}, [dest]={1}", SourceFile, DestinationFile);
            // Equal normalized paths mean the key is already in place; deleting the destination
            // then would destroy the only copy.
            if (SourceFile.NormalizePath() != DestinationFile.NormalizePath()) {
                Directory.CreateDirectory(Path.GetDirectoryName(DestinationFile));
                // File.Move fails when the destination exists, so it is deleted first; File.Delete
                // does not throw when the file is absent.
                File.Delete(DestinationFile);
                File.Move(SourceFile, DestinationFile);
            }
            UserLogger.Info("Done.");
            return new BuildTaskResult<int> {Result = 0};
        }
    }
}
