using System;
using System.IO;
using System.Collections.Generic;
using System.Linq;
using log4net;

namespace AddonBuilder
{
    /// <summary>
    ///     Class to hold and parse command line arguments.
    /// </summary>
    internal class BuilderCommandLine
    {

    #region Properties

        /// <summary>
        ///     Properties to print help.
        /// </summary>
        public bool PrintHelp { get; private set; }

        /// <summary>
        ///     Directory to pack.
        /// </summary>
        /// <value> The source. </value>
        public string SourceDir { get; private set; }

        /// <summary>
        ///     PBO file to create.
        /// </summary>
        /// <value> The arguments from command line. </value>
        public string DestDir { get; private set; }

        /// <summary>
        ///     File with list of files to be included directly to PBO.
        /// </summary>
        /// <value> The include file. </value>
        public string IncludeFileName { get; private set; }

        /// <summary>
        ///     Temp directory for files to be binarized.
        /// </summary>
        /// <value> The temporary. </value>
        public string TempDir { get; private set; }

        /// <summary>
        ///     Prefix of packed addon.
        /// </summary>
        /// <value> The prefix. </value>
        public string AddonPrefix { get; private set; }

        /// <summary>
        ///     Gets project root path.
        /// </summary>
        /// <value> The project. </value>
        public string Project { get; private set; }

        /// <summary>
        ///     Gets signature BIPRIVATEKEY file that will be used to sign the addon.
        /// </summary>
        /// <value> The sign. </value>
        public string SignatureFile { get; private set; }

        /// <summary>
        ///     Gets a value indicating whether [pack only].
        /// </summary>
        /// <value> <c> true </c> if [pack only]; otherwise, <c> false </c> . </value>
        public bool PackOnly { get; private set; }

        /// <summary>
        ///     Gets a value indicating whether [clear temporary].
        /// </summary>
        /// <value> <c> true </c> if [clear temporary]; otherwise, <c> false </c> . </value>
        public bool ClearTemp { get; private set; }

        /// <summary>
        ///     Gets a value indicating whether [batch execution].
        /// </summary>
        /// <value> <c> true </c> if [batch execution]; otherwise, <c> false </c> . </value>
        public bool BatchExecution { get; private set; }

        /// <summary>
        ///     Directory path with Arma 3 Tools.
        /// </summary>
        /// <value> The arguments from command line. </value>
        public string Arma3ToolsPath { get; private set; }

        /// <summary>
        ///     Path of the binarize Exe.
        /// </summary>
        /// <value> The binarize executable. </value>
        public string BinarizeExePath { get; private set; }

        /// <summary>
        ///     The path to CfgConvert Exe.
        /// </summary>
        /// <value> The configuration convert executable. </value>
        public string CfgConvertExePath { get; private set; }

        /// <summary>
        ///     Gets the filebank exe path.
        /// </summary>
        /// <value> The filebank path. </value>
        public string FilebankExePath { get; private set; }

        /// <summary>
        ///     Gets the dssignfile exe path.
        /// </summary>
        /// <value> The filebank path. </value>
        public string DssignfileExePath { get; private set; }


        /// <summary>
        /// Gets dependency of created addon.
        /// </summary>
        /// <value> The dependency. </value>
        public string Dependency { get; private set; }


        /// <summary>
        /// Gets file path with file patterns ignored(excluded) from the addon.
        /// </summary>
        /// <value> The exclude. </value>
        public string ExcludeFile { get; set; }

        /// <summary>
        /// 	Gets a value indicating whether textures should be binarized, even if 
        ///     they are unreferenced outside models and not present in any textures.lst.
        /// </summary>
        /// <value> <c>true</c> if 'Binarize all textures' should be used, otherwise <c>false</c>. </value>
        public bool BinarizeAllTextures { get; set; }

        /// <summary>
        /// 	Gets a value indicating whether Binarize logging should be minimal.
        ///     (eg. logging disabled)
        /// </summary>
        /// <value> <c>true</c> when Binarize console log should be disable, otherwise <c>false</c>. </value>
        public bool BinarizeNoLogs { get; set; }

        /// <summary>
        /// 	Gets specified binarization AppId to be set.
        /// </summary>
        /// <value> 0 when Binarize AppId has not been defined, otherwise Binarize AppId. </value>
        public ulong? BinarizeAppId { get; set; }

        #endregion


        private static readonly ILog Logger = LogManager.GetLogger("BuilderCommandLine"); // Accessing Logger property causes exception if lazily initialized


        /// <summary>Initializes a new instance of the <see cref="BuilderCommandLine" /> class.</summary>
        private BuilderCommandLine()
        {
            // Project is never null, so the sub-path check in Parse can call ToLowerInvariant on
            // it even without -project.
            this.Project = string.Empty;

            // Default values
            this.BinarizeNoLogs = true;
        }

        /// <summary>
        ///     Parses the specified arguments from command line.
        /// </summary>
        public static BuilderCommandLine Parse(IList<string> args)
        {
            if (args == null) throw new ArgumentNullException("args");

            // Log the arguments
            if (Logger.IsDebugEnabled)
            {
                for (int i = 0; i < args.Count; i++)
                {
                    Logger.DebugFormat("[arg{0}]={1}", i, args.ElementAt(i));
                }
            }


            // With no arguments, or with options but no paths, the result has BatchExecution false
            // and the GUI starts.
            var cl = new BuilderCommandLine();

            // Nothing to do
            if (!args.Any())
            {
                // Returns before any option handler runs, so every default stays as set in the
                // constructor.
                return cl;
            }


            #region Parse parameters

            // Names ending in ':' take an optional value, so -clear, -help, -packonly and
            // -binarizeAllTextures accept -name or -name=value and ignore the value. Handlers run
            // inside p.Parse, and their exceptions leave Parse directly.
            var p = new NDesk.Options.OptionSet
            {  
                {
                    "project:", 
                    path => cl.Project = path
                },
                {
                    "prefix:", 
                    prefix => cl.AddonPrefix = prefix
                },
                {
                    "temp:", 
                    temp => cl.TempDir = temp
                },
                {
                    "sign:|signature:", filename =>
                    {
                        // An optional-value option given without '=' arrives as null, so a bare
                        // -sign is rejected here.
                        if (string.IsNullOrEmpty(filename))
                        {
                            throw new InvalidCommandLineArgumentException("signature argument cannot be empty", "signature");
                        }

                        // A relative key path is resolved against the working directory and stored
                        // as a full path.
                        cl.SignatureFile = Path.GetFullPath(filename);
                        if (!File.Exists(cl.SignatureFile))
                        {
                            throw new InvalidCommandLineArgumentException("Signature file does NOT exists", "signature");
                        }
                    }
                },
                {
                    "clear:", clear => cl.ClearTemp = true
                },
                {
                    "help:", help => cl.PrintHelp = true
                },
                {
                    "packonly:", pack => cl.PackOnly = true
                },
                {
                    "dependency:", dep => cl.Dependency = dep
                },
                {
                    "include:", inc =>
                    {
                        // Stored as a full path resolved against the working directory. The file
                        // must exist at parse time.
                        cl.IncludeFileName = Path.GetFullPath(inc);

                        if (!File.Exists(cl.IncludeFileName))
                        {
                            throw new InvalidCommandLineArgumentException("File does NOT exists.", "include");
                        }
                    }
                },
                {
                    "exclude:", excludeFile =>
                    {
                        cl.ExcludeFile = Path.GetFullPath(excludeFile);

                        if (!File.Exists(cl.ExcludeFile))
                        {
                            throw new InvalidCommandLineArgumentException("File does NOT exists.", "excludeFile");
                        }
                    }
                },
                {
                    "binarize:", binarizeExe =>
                    {
                        // Tool paths are stored as given, not made absolute. File.Exists(null)
                        // returns false, so a bare -binarize is rejected too.
                        if (!File.Exists(binarizeExe))
                        {
                            throw new InvalidCommandLineArgumentException("File does NOT exists.", "binarize");
                        }
                        cl.BinarizeExePath = binarizeExe;
                    }
                },
                {
                    "cfgConvert:|cfgconvert:", cfgConvertExe =>
                    {
                        if (!File.Exists(cfgConvertExe))
                        {
                            throw new InvalidCommandLineArgumentException("File does NOT exists.", "cfgConvertExe");
                        }

                        cl.CfgConvertExePath = cfgConvertExe;
                    }
                },
                {
                    "fileBank:|filebank:", fileBankExe =>
                    {
                        if (!File.Exists(fileBankExe))
                        {
                            throw new InvalidCommandLineArgumentException("File does NOT exists.", "fileBankExe");
                        }

                        cl.FilebankExePath = fileBankExe;
                    }
                },
                {
                    "dsSignFile:|dssignfile:", dsSignFileExe =>
                    {
                        if (!File.Exists(dsSignFileExe))
                        {
                            throw new InvalidCommandLineArgumentException("File does NOT exists.", "dsSignFileExe");
                        }

                        cl.DssignfileExePath = dsSignFileExe;
                    }
                },
                {
                    "binarizeAllTextures:", value =>
                    {
                        cl.BinarizeAllTextures = true;
                    }
                },
                {
                    "binarizeNoLogs", value =>
                    {
                        cl.BinarizeNoLogs = true;
                    }
                },
                {
                    "binarizeFullLogs", value =>
                    {
                        cl.BinarizeNoLogs = false;
                    }
                },
                {
                    "toolsDirectory:", directoryPath =>
                        {
                            // Directory.Exists(null) returns false, so a bare -toolsDirectory is
                            // rejected.
                            if(!Directory.Exists(directoryPath))
                            {
                                throw new InvalidCommandLineArgumentException("Directory does NOT exists.", "directoryPath");
                            }

                            cl.Arma3ToolsPath = directoryPath;
                        }
                }
            };

            #endregion


            // NDesk returns, in order, every argument it did not match as an option. An unknown
            // option such as -foo also lands here and counts as a positional path.
            List<string> remainingArgs = p.Parse(args);

            // Options without paths start the GUI instead of a batch build.
            if (remainingArgs.Count == 0)
            {
                // Everything should be set from command line later (such as arma3 tools directory path)
                return cl;
            }

            if (remainingArgs.Count == 1)
            {
                throw new MissingCommandLineArgumentException("Destination dir is mandatory.", "destination_path");
            }

            // The source must be absolute and must exist. The destination must be absolute but may
            // not exist yet.
            if (remainingArgs.Count == 2)
            {
                cl.SourceDir = remainingArgs[0];
                cl.ValidateDir(cl.SourceDir, "source_path", UriKind.Absolute, true);

                cl.DestDir = remainingArgs[1];
                cl.ValidateDir(cl.DestDir, "destination_path", UriKind.Absolute, false);
                
                // This is the only place batch mode is switched on.
                cl.BatchExecution = true;
            }

            if (remainingArgs.Count > 2)
            {
                throw new InvalidCommandLineArgumentException("Invalid number of arguments. There can be only one source_path and destination_path at the same time", null);
            }

            // Reached only with exactly two paths, so SourceDir is set. The test is a
            // case-insensitive substring match on the raw strings: for example, source
            // C:\Work\Addon with project c:\work passes.
            if (!cl.SourceDir.ToLowerInvariant().Contains(cl.Project.ToLowerInvariant()))
            {
                throw new InvalidCommandLineArgumentException(string.Format("Project dir '{0}' is not sub-path of source directory '{1}'", cl.Project, cl.SourceDir), "project");
            }


            return cl;
        }

        /// <summary>Validates the dir.</summary>
        /// <param name="dir">The dir to validate.</param>
        /// <param name="argumentName">Name of the argument.</param>
        /// <param name="kind">The kind.</param>
        /// <param name="mustExist">if set to <c>true</c> [must exist].</param>
        /// <exception cref="InvalidCommandLineArgumentException"></exception>
        private void ValidateDir(string dir, string argumentName, UriKind kind, bool mustExist)
        {
            if (string.IsNullOrEmpty(dir))
            {
                throw new InvalidCommandLineArgumentException("path is empty", argumentName);
            }

            // IsPathRooted also counts forms like \addon and C:addon as rooted, so they take this
            // branch.
            if (Path.IsPathRooted(dir))
            {
                if (mustExist && !Directory.Exists(dir))
                {
                    throw new InvalidCommandLineArgumentException(string.Format("Specified path does not exists. [path]={0}", dir), argumentName);
                }
            }
            else
            {
                if (kind == UriKind.Absolute)
                {
                    // In this else branch dir is never rooted, so UriKind.Absolute always throws
                    // here.
                    if (!Path.IsPathRooted(dir))
                    {
                        throw new InvalidCommandLineArgumentException(string.Format("Specified path is not absolute. [path]={0}", dir), argumentName);
                    }
                }
                else
                {
                    if (string.IsNullOrEmpty(Project))
                    {
                        if (!Directory.Exists(Path.GetFullPath(dir)))
                        {
                            throw new InvalidCommandLineArgumentException(string.Format("Relative path does not exists. [path]={0}", dir), argumentName);
                        }
                    }
                    else
                    {
                        if (!Path.IsPathRooted(Project))
                        {
                            throw new InvalidCommandLineArgumentException("project");
                        }

                        if (!Directory.Exists(Project))
                        {
                            throw new InvalidCommandLineArgumentException("project");
                        }

                        // For example, Project C:\proj and dir addons\a give C:\proj\addons\a.
                        var dirWithRoot = Path.Combine(Project, dir);
                        if (!Directory.Exists(dirWithRoot))
                        {
                            throw new InvalidCommandLineArgumentException(string.Format("Relative path does not exists. [path]={0}", dirWithRoot), argumentName);
                        }
                    }
                }
            }
        }
    }
}
