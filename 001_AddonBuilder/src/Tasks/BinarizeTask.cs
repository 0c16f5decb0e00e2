/*
 * Runs the binarize executable given to the base class as one process over the source directory,
 * writing into the destination directory. The constructor passes the project, source and temp
 * directories through TaskHelper.CheckDir before storing them, while the destination is stored as
 * given. ExecuteImpl builds the whole command line from these paths and optionally prefixes
 * -noLogs. It then starts the process once, logs its errors and returns its result.
 */
using System;
using System.Diagnostics;
using System.IO;
using log4net;
using SharedResources;
using Utils;

namespace AddonBuilder.Tasks
{
    class BinarizeTask : ProcessBuildTask
    {
        public string ProjectDir { get; private set; }
        public string SourceDir { get; private set; }
        public string TempDir { get; private set; }
        public string DestDir { get; private set; }
        public bool Silent { get; private set; }
        private static readonly ILog UserLogger = LogManager.GetLogger("user");

        public bool NoLogs { get; set; }

        public ulong? AppId { get; private set; }

        public BinarizeTask(string binarizeExe, string projectDir, string sourceDir, string tempDir, string destDir, bool noLogs, ulong? appId) : base (binarizeExe)
        {
            TaskId = (int)TaskIds.Binarize;

            TaskHelper.CheckDir(projectDir);
            ProjectDir = projectDir;
            TaskHelper.CheckDir(sourceDir);
            SourceDir = sourceDir;
            TaskHelper.CheckDir(tempDir);
            TempDir = tempDir;
            DestDir = destDir;
            NoLogs = noLogs;
            AppId = appId;
        }

        protected override BuildTaskResult<int> ExecuteImpl(object state)
        {
            UserLogger.Info("Binarizing ...");
            // Trailing backslashes are trimmed, so a path such as C:\mod\ is passed as C:\mod,
            // both here and in the quoted arguments below.
            ProcessStartInfo.WorkingDirectory = ProjectDir.TrimEnd('\\');
            string outputDir = ProjectDir.TrimEnd('\\');
            string excludeDir = SourceDir;
            string texturesDir = TempDir.TrimEnd('\\');
            string binPath = Path.GetDirectoryName(ProcessStartInfo.FileName);
            string source = SourceDir.TrimEnd('\\');
            // One worker per logical processor. For example, an eight-thread machine gives
            // -maxProcesses=8.
            int calculatedProcessesNumber = Environment.ProcessorCount;
            ProcessStartInfo.Arguments = $@"-targetBonesInterval=56 -maxProcesses={calculatedProcessesNumber} -always -silent -addon=""{outputDir}"" -exclude=""{excludeDir}\exclude.lst"" -textures=""{texturesDir}"" -binpath=""{binPath}"" ""{source}"" ""{DestDir}""";

            if (NoLogs)
            {
                // Prepended, so the flag comes before all the other options.
                ProcessStartInfo.Arguments = "-noLogs " + ProcessStartInfo.Arguments;
            }

            BuildTaskResult<int> result = StartProcess();
            PrintErrors(result);
            UserLogger.Info("Done.");
            return result;
        }
    }
}
