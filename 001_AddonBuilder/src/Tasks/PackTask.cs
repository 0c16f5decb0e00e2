/*
 * Runs an external file-bank executable that packs an addon directory into a destination
 * directory, with an exclude list and a prefix property on its command line. The constructor
 * checks its inputs first. ExecuteImpl then builds the arguments, starts the process through the
 * base class and returns its result.
 */
using System;
using System.IO;
using Utils;
using log4net;

namespace AddonBuilder.Tasks
{
    internal class PackTask : ProcessBuildTask
    {
        public string PackDir { get; private set; }
        public string AddonPrefix { get; private set; }
        public string ExcludeListPath { get; private set; }
        private static readonly ILog _userLogger = LogManager.GetLogger("user");
        private string _destDir;

        public PackTask(string filebankExe, string packDir, [NotNull] string destDir, string addonPrefix, string excludeListPath) : base(filebankExe)
        {
            TaskId = (int)TaskIds.FileBank;

            PackDir = Path.GetFullPath(packDir);
            if (!Directory.Exists(PackDir)) throw new DirectoryNotFoundException(PackDir);

            if (string.IsNullOrEmpty(addonPrefix))
                throw new ArgumentException("empty or null addon prefix provided", "addonPrefix");
            AddonPrefix = addonPrefix;

            // Existence is checked on the resolved full path, but the path is stored as given.
            if (!File.Exists(Path.GetFullPath(excludeListPath)))
                throw new ArgumentException("provided exclude list file does not exists", "excludeListPath");
            ExcludeListPath = excludeListPath;

            _destDir = destDir;
        }

        protected override BuildTaskResult<int> ExecuteImpl(object state)
        {
            _userLogger.InfoFormat("Packing \"{0}\"...", PackDir);

            // Arguments {3} (destination) come before {2} (source). Trailing separators are
            // trimmed so none sits right before a closing quote.
            ProcessStartInfo.Arguments = string.Format("-exclude \"{0}\" -property prefix={1} -dst \"{3}\" \"{2}\"",
                ExcludeListPath,
                AddonPrefix,
                PackDir.TrimEnd(Path.DirectorySeparatorChar),
                _destDir.TrimEnd(Path.DirectorySeparatorChar));
            var r = StartProcess();
            // Errors are only printed; the result is returned either way.
            PrintErrors(r);

            _userLogger.Info("Done.");
            return r;
        }
    }
}
