using System;
using System.IO;
using System.Linq;
using log4net;

namespace AddonBuilder.Tasks
{
    /// <summary>
    /// For -binarizeAllTextures: lists every .tga and .png texture of the source in its textures.lst
    /// (paths relative to the project), so Binarize converts them all. The list's former lines and
    /// its path go into the BuildTaskContext, and DeleteTextureLst puts them back after Binarize.
    /// </summary>
    class TexturesLstBuilderTask : BuildTask<BuildTaskResult<int>>
    {
        private static readonly ILog UserLogger = LogManager.GetLogger("user");
        private const string TexturesLst = "textures.lst";

        public string SourceDir { get; private set; }
        public string ProjectDir { get; private set; }

        public TexturesLstBuilderTask(string sourceDir, string projectDir)
        {
            TaskHelper.CheckDir(sourceDir);
            SourceDir = sourceDir;
            ProjectDir = projectDir;
        }

        protected override BuildTaskResult<int> ExecuteImpl(object state)
        {
            UserLogger.Info("Listing all textures ...");
            var lstPath = Path.Combine(SourceDir, TexturesLst);
            var original = File.Exists(lstPath) ? File.ReadAllLines(lstPath) : new string[0];
            var context = state as BuildTaskContext;
            if (context != null)
            {
                context.OriginalTexturesLstContent = original;
                context.TextureLstToDelete = lstPath;
            }

            var root = ProjectDir.TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
            var textures = Directory.EnumerateFiles(SourceDir, "*.*", SearchOption.AllDirectories)
                                    .Where(f => f.EndsWith(".tga", StringComparison.OrdinalIgnoreCase) || f.EndsWith(".png", StringComparison.OrdinalIgnoreCase))
                                    .Select(f => f.StartsWith(root, StringComparison.OrdinalIgnoreCase) ? f.Substring(root.Length) : f);
            File.WriteAllLines(lstPath, original.Concat(textures).Distinct());
            UserLogger.Info("Done.");
            return new BuildTaskResult<int>();
        }
    }
}
