using System.IO;
using System.Linq;
using log4net;

namespace AddonBuilder.Tasks
{
    /// <summary>
    /// Deletes the folders under the temp folder that hold no file, deepest first, so none is packed.
    /// </summary>
    class RemoveEmptyFoldersTask : BuildTask<BuildTaskResult<int>>
    {
        private static readonly ILog UserLogger = LogManager.GetLogger("user");

        public string TempDir { get; private set; }

        public RemoveEmptyFoldersTask(string tempDir)
        {
            TempDir = tempDir;
        }

        protected override BuildTaskResult<int> ExecuteImpl(object state)
        {
            UserLogger.Info("Removing empty folders ...");
            if (Directory.Exists(TempDir))
            {
                foreach (var dir in Directory.GetDirectories(TempDir, "*", SearchOption.AllDirectories).OrderByDescending(d => d.Length))
                {
                    if (!Directory.EnumerateFileSystemEntries(dir).Any()) Directory.Delete(dir);
                }
            }
            UserLogger.Info("Done.");
            return new BuildTaskResult<int>();
        }
    }
}
