/*
 * Restores or removes a textures list file named in the BuildTaskContext passed as state.
 */
using log4net;
using System;
using System.IO;
using Utils;

namespace AddonBuilder.Tasks {
    class DeleteTextureLst : BuildTask<BuildTaskResult<int>> {
        private static readonly ILog Logger = log4net.LogManager.GetLogger("DeleteTexturesLstTask");

        public string SourceDir { get; set; }

        public DeleteTextureLst([NotNull] string sourceDir) {
            if (sourceDir == null) throw new ArgumentNullException(nameof(sourceDir));
            // Throws ArgumentException when the directory does not exist.
            if (!Directory.Exists(sourceDir)) throw new ArgumentException($"SourceDir: '{sourceDir}' does not exists");
            SourceDir = sourceDir;
        }

        protected override BuildTaskResult<int> ExecuteImpl(object state) {
            try {
                // Any other state, including null, skips both branches and yields a default
                // result.
                var buildTaskContext = state as BuildTaskContext;
                if (buildTaskContext != null) {
                    var hasTextureLst = !string.IsNullOrWhiteSpace(buildTaskContext.TextureLstToDelete);
                    var hasOriginalContent = buildTaskContext.OriginalTexturesLstContent != null && buildTaskContext.OriginalTexturesLstContent.Length > 0;

                    // With saved lines, the file is recreated (FileMode.Create truncates it) and
                    // the lines are written back. With a path but no lines, or an empty array, the
                    // file is deleted instead.
                    if (hasTextureLst && hasOriginalContent) {
                        using (FileStream fs = new FileStream(buildTaskContext.TextureLstToDelete, FileMode.Create, FileAccess.Write))
                        using (StreamWriter writer = new StreamWriter(fs)) {
                            foreach (string line in buildTaskContext.OriginalTexturesLstContent) writer.WriteLine(line);
                        }
                    } else if (hasTextureLst) {
                        File.Delete(buildTaskContext.TextureLstToDelete);
                    }
                }

                return new BuildTaskResult<int>();
            } catch (Exception e) {
                Logger.Error(e);
                throw;
            }
        }
    }
}
