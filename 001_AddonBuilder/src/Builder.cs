/*
 * Builds one addon by queuing a fixed sequence of build tasks in the constructor, chosen from a
 * BuilderConfiguration, and then running them in order with Run. The constructor derives a
 * per-addon temp folder under the configured temp dir from where the source folder sits below the
 * project folder, and most tasks work inside that folder. Run passes one shared BuildTaskContext
 * through the tasks and stops at the first task that is cancelled, returns a non-zero result or
 * throws. CancelAsync can be called from another thread: it sets a lock-guarded flag that Run
 * checks before each task, and it forwards the cancel to every queued task.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using AddonBuilder.Tasks;
using Utils;using log4net;
using log4net.Appender;

namespace AddonBuilder
{
    /// <summary>
    /// The task list is filled once, in the constructor; after that, Run and CancelAsync only read
    /// it.
    /// </summary>
    internal class Builder : ITaskProcessor< BuildTaskResult<int> >
    {
        private readonly BuilderConfiguration _cfg;

        /// <summary>
        /// Read under the same lock that CancelAsync writes under, so a cancel set on another
        /// thread is seen by the thread running Run.
        /// </summary>
        public bool CancelationPending
        {
            get
            {
                lock ( _cancelSync )
                {
                    return _cancelationPending;
                }
            }
        }

        private readonly object _cancelSync = new object();
        private bool _cancelationPending;
        private static readonly ILog Logger = LogManager.GetLogger( "AddonBuilder" );
        private static readonly ILog UserLogger = LogManager.GetLogger( "user" );
        
        /// <summary>
        /// Tasks in execution order; the order the constructor adds them is the order Run executes
        /// them.
        /// </summary>
        private readonly List < BuildTask < BuildTaskResult<int> > > _tasks = new List< BuildTask < BuildTaskResult<int> > >();

        /// <summary>
        /// Run reports these values in Result, except when a task fails: that task's own non-zero
        /// Result is passed through unchanged, so callers can see values outside this set.
        /// </summary>
        public enum ResultCode
        {
            Success = 0,
            Fail = 1,
            Canceled = 2
        }

        public Builder( [NotNull] BuilderConfiguration cfg )
        {
            if( cfg == null ) throw new ArgumentNullException( "cfg" );
            _cfg = cfg;
            _cfg.Dump();
            UserLogger.Info( new string('-', 20) );
            // A missing tool is only logged here and does not stop construction.
            TestToolPath( _cfg.BinarizeExePath, "Binarize" );
            TestToolPath( _cfg.CfgConvertExePath, "CfgConvert" );
            TestToolPath( _cfg.DssignfileExePath, "DsSignFile" );
                        TestToolPath( _cfg.FilebankExePath, "FileBank" );
            UserLogger.Info( new string( '-', 20 ) );

            //NOTE project name - "My Mod" project. There can be many addons in one "My Mod" project
            // project dir - e.g. "X:\MyMod",
            string projectName = Path.GetFileName( cfg.ProjectDir.ToLowerInvariant().TrimEnd( Path.DirectorySeparatorChar ) ).ToLowerInvariant();
            // addonSubdir - e.g. "addons/myAddon/"
            // The project name is looked for where the project folder ends, not anywhere in the path.
            string sourceLower = cfg.SourceDir.ToLowerInvariant();
            // The search starts where the project folder name should end, not at the start of the
            // path. Example: ProjectDir "X:\MyMod" gives projectName "mymod" and a start of 8 - 5
            // = 3. For the source "x:\mymod\addons\myaddon" the match is at 3, so the substring
            // from 8 is "\addons\myaddon", and trimming leaves "addons\myaddon".
            int projectNameAt = sourceLower.IndexOf( projectName, Math.Min( cfg.ProjectDir.TrimEnd( Path.DirectorySeparatorChar ).Length - projectName.Length, sourceLower.Length ) );
            string addonSubdir = sourceLower.Substring( projectNameAt + projectName.Length );
            addonSubdir = addonSubdir.Trim( Path.DirectorySeparatorChar );
            string tempDir;
            // An empty subdir means the source folder is the project folder itself, so the temp
            // folder is named after the project.
            if (string.IsNullOrEmpty(addonSubdir))
            {
                tempDir = Path.Combine(cfg.TempDir, projectName);
            }
            else if (Path.IsPathRooted(addonSubdir))
            {
                // The root is removed because Path.Combine returns a rooted second argument as it
                // is and would drop TempDir. For example, "C:\other\addon" becomes "other\addon".
                var root = Path.GetPathRoot(addonSubdir);
                addonSubdir = addonSubdir.Replace(root, "");
                tempDir = Path.Combine(cfg.TempDir, addonSubdir);
            }
            else
            {
                tempDir = Path.Combine(cfg.TempDir, addonSubdir);
            }
            // - project subdir e.g. "c:/source/my_mod/addons/myProject/texture.paa"
            // - build temp dir e.g. "c:/temp/mymod/addons/myproject/texture.paa"
            Directory.CreateDirectory( tempDir );

            // Queued first, so the old temp contents are gone before any task writes into tempDir.
            if ( _cfg.ClearTemp )
            {//clear temp
                var task = new ClearTempTask( tempDir );
                _tasks.Add( task );
            }

            // In pack-only mode the source is copied into temp unchanged, and PackOnlyCfgTask
            // handles the config instead of CfgConvert and Binarize.
            if (cfg.PackOnly)
            {// only pack

                var copyToTemp = new CopyToTemp(cfg.SourceDir, tempDir);
                _tasks.Add(copyToTemp);

                var packCfgTask = new PackOnlyCfgTask(tempDir, cfg.Author, cfg.Dependency);
                _tasks.Add(packCfgTask);
            }
            else
            {// binarize

                if (cfg.WhiteList != null && cfg.WhiteList.Any())
                {
                    var syncFoldersTask = new SyncFoldersTask(tempDir, cfg.SourceDir, cfg.WhiteList);
                    _tasks.Add(syncFoldersTask);
                }

                var cfgConvertTask = new CfgConvertTask(cfg.CfgConvertExePath, tempDir, cfg.SourceDir, cfg.ProjectDir.TrimEnd('\\'), cfg.Author, cfg.ResolveAuthorNameFunc, cfg.Dependency);
                _tasks.Add(cfgConvertTask);

                // The texture list task runs before BinarizeTask, and DeleteTextureLst (gated by
                // the same flag) runs after it, so the list file exists in SourceDir only around
                // the binarize step.
                if ( cfg.BinarizeAllTextures )
                {
                    var lstTask = new TexturesLstBuilderTask( cfg.SourceDir, cfg.ProjectDir );
                    _tasks.Add( lstTask );
                }

                var binarizeTask = new BinarizeTask(cfg.BinarizeExePath, cfg.ProjectDir, cfg.SourceDir, cfg.TempDir, tempDir, cfg.NoLogs, cfg.AppId );
                _tasks.Add(binarizeTask);

                if ( cfg.BinarizeAllTextures )
                {
                    _tasks.Add( new DeleteTextureLst( cfg.SourceDir ) );
                }
            }

            // Runs in both modes, after the content steps and before the header binarize and
            // packing.
            var removeEmptyTask = new RemoveEmptyFoldersTask(tempDir);
            _tasks.Add( removeEmptyTask );

            BuildTask<BuildTaskResult<int>> headerBin = null;
            var fileBankFolder = Path.GetDirectoryName(cfg.FilebankExePath);
            // Queued in both pack-only and binarize modes.
            headerBin = new TextureHeaderBinazrizeTask(cfg.BinarizeExePath, tempDir, tempDir, fileBankFolder, cfg.ExcludeListFilename);
            _tasks.Add(headerBin);

            // The packer writes into cfg.TempDir, not tempDir, and names the archive after the
            // folder it packs, e.g. "<TempDir>\addons\myaddon" gives "<TempDir>\myaddon.pbo".
            var packTask = new PackTask(cfg.FilebankExePath, tempDir, cfg.TempDir, cfg.AddonPrefix, cfg.ExcludeListFilename);
            _tasks.Add( packTask );

            // Must match the packer's naming: for tempDir "<TempDir>\addons\myaddon",
            // Path.GetFileName gives "myaddon", so the path is "<TempDir>\myaddon.pbo".
            var generatedPboPath = cfg.TempDir + Path.DirectorySeparatorChar +
                                   Path.GetFileName( tempDir ) + ".pbo";

            // Signing runs on the generated archive in TempDir, before it is copied, so the
            // signature file sits next to it.
            if (!string.IsNullOrEmpty(cfg.SignatureFile))
            {
                var signTask = new SignPBOTask(cfg.DssignfileExePath, generatedPboPath, cfg.SignatureFile);
                _tasks.Add(signTask);
            }

            var destPboPath = Path.Combine( cfg.DestDir, cfg.DestFilename );
            // DestFilename may differ from the generated name, so the copy can also rename the
            // archive.
            var copyTask = new CopyPBOTask( generatedPboPath, destPboPath );
            _tasks.Add( copyTask );

            if (!string.IsNullOrEmpty(cfg.SignatureFile))
            {
                var bisignExt = cfg.GetSignFileExtension();
                // The extension from GetSignFileExtension is appended to both the source and
                // destination archive paths, so the signature follows the archive's final name.
                var copySignKeyTask = new CopySignKeyTask( generatedPboPath + bisignExt, destPboPath + bisignExt );
                _tasks.Add( copySignKeyTask );
            }
        }

        public BuildTaskResult<int> Run()
        {
            UserLogger.Info("Builder starting...");
            BuildTaskContext ctx = new BuildTaskContext();
            foreach( BuildTask<BuildTaskResult<int>> task in _tasks )
            {
                try
                {
                    // Checked before each task, so a cancel that arrives during a task takes
                    // effect once that task returns, unless the task itself honours CancelAsync.
                    if ( CancelationPending )
                    {
                        // An early cancel does not set Result and writes no user log line, unlike
                        // the task-reported cancel below.
                        return new BuildTaskResult<int> { Cancelled = true };
                    }
                    BuildTaskResult<int> res = task.Execute( ctx );
                    // Cancellation is checked before Result, so a cancelled task counts as
                    // cancelled even if its Result is non-zero.
                    if( res.Cancelled )
                    {
                        UserLogger.Info("Build canceled");
                        return new BuildTaskResult<int> { Cancelled = true, Result = (int)ResultCode.Canceled };
                    }
                    if (res.Result != 0)
                    {
                        UserLogger.Error("Build failed");
                        // The failing task's id is stamped on its own result so the caller can
                        // tell which step failed.
                        res.TaskId = task.TaskId;
                        return res;
                    }
                }
                catch( Exception ex )
                {
                    // The full exception goes to the internal log, and the user log only gets the
                    // short message; the exception is still returned to the caller.
                    Logger.Error( ex );
                    UserLogger.Error("Build failed");
                    return new BuildTaskResult<int> { Result = (int)ResultCode.Fail, Exception = ex };
                }

                // A blank user-log line separates the output of consecutive tasks.
                UserLogger.Info("");
            }
            Logger.Debug("Build Successful");
            UserLogger.Info("Build Successful");
            return new BuildTaskResult<int> { Result = (int)ResultCode.Success };
        }

        /// <summary>
        /// Sets the flag first, then calls CancelAsync on every task in the list, including tasks
        /// that have already finished or have not started yet.
        /// </summary>
        public void CancelAsync()
        {
            lock( _cancelSync )
            {
                _cancelationPending = true;
            }
            foreach (var task in _tasks)
            {
                task.CancelAsync();
            }
        }

        private static void TestToolPath(string toolPath, string toolName)
        {
            if (!string.IsNullOrWhiteSpace(toolPath) && File.Exists(toolPath))
            {
                // The tool name is right-aligned in a 15-character column so the found and
                // not-found lines line up.
                UserLogger.InfoFormat("{0,15} -      found: '{1}'.", toolName, toolPath);
            }
            else
            {
               
                UserLogger.ErrorFormat("{0,15} - not found: '{1}'.", toolName, toolPath);
            }
        }
    }
}
