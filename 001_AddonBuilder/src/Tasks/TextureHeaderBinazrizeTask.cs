using System.IO;
using log4net;

namespace AddonBuilder.Tasks
{
    /// <summary>
    /// Runs Binarize once more over the folder to be packed, to write the texture headers file
    /// (texHeaders.bin) for the textures in it.
    /// </summary>
    class TextureHeaderBinazrizeTask : ProcessBuildTask
    {
        private static readonly ILog UserLogger = LogManager.GetLogger("user");

        public string SourceDir { get; private set; }
        public string DestDir { get; private set; }
        public string BinPath { get; private set; }
        public string ExcludeListPath { get; private set; }

        public TextureHeaderBinazrizeTask(string binarizeExe, string sourceDir, string destDir, string binPath, string excludeListPath) : base(binarizeExe)
        {
            TaskId = (int)TaskIds.Binarize;
            SourceDir = sourceDir;
            DestDir = destDir;
            BinPath = binPath;
            ExcludeListPath = excludeListPath;
        }

        protected override BuildTaskResult<int> ExecuteImpl(object state)
        {
            UserLogger.Info("Building texture headers ...");
            ProcessStartInfo.WorkingDirectory = SourceDir;
            ProcessStartInfo.Arguments = $@"-texheader -exclude=""{ExcludeListPath}"" -binpath=""{BinPath}"" ""{SourceDir.TrimEnd(Path.DirectorySeparatorChar)}"" ""{DestDir.TrimEnd(Path.DirectorySeparatorChar)}""";
            var result = StartProcess();
            PrintErrors(result);
            UserLogger.Info("Done.");
            return result;
        }
    }
}
