/*
 * Gathers every setting one build needs into properties that, apart from AppId, only the
 * constructors set. One constructor reads command-line arguments and defaults each tool path to a
 * tools folder. The other reads saved application settings and may replace the author with the
 * Steam user's id. Both normalise the source path first, then derive the destination folder and
 * file name, project folder and addon prefix from it through the same static helpers. Both default
 * an empty temp dir to the Temp folder under local application data, and an empty exclude list to
 * exclude.lst beside the FileBank tool. Dump writes the result to the debug log.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Utils;
using log4net;

namespace AddonBuilder
{
    internal class BuilderConfiguration
    {

        #region path info
        public string SourceDir { get; private set; }
        public string DestDir { get; private set; }
        public string DestFilename { get; private set; }
        #endregion

        public string ProjectDir { get; private set; }
        public bool PackOnly { get; private set; }
        public string AddonPrefix { get; private set; }
        public string TempDir { get; private set; }
        public bool ClearTemp { get; private set; }

        public string SignatureFile { get; private set; }
        public bool CreateSignature { get; private set; }

        public IEnumerable< string> WhiteList { get; private set; }
        
        public string BinarizeExePath { get; private set; }
        public string CfgConvertExePath { get; private set; }
        public string FilebankExePath { get; private set; }
        public string DssignfileExePath { get; private set; }

        public string Author { get; private set; }
        /// <summary>
        /// Receives two names and returns the one to use; the command-line constructor always
        /// returns the first, and the settings constructor takes it from its caller.
        /// </summary>
        public Func< string, string, string > ResolveAuthorNameFunc { get; private set; }
        public string Dependency { get; private set; }

        public string ExcludeListFilename { get; private set; }

        public bool BinarizeAllTextures { get; private set; }

        public bool NoLogs { get; private set; }

        public ulong? AppId { get; set; }

        /// <summary>
        /// In the shown code, this is read only inside the settings constructor.
        /// </summary>
        private readonly SteamUserData _steamUserData;
        
        private static readonly ILog Logger = LogManager.GetLogger("BuilderConfiguration");

        public BuilderConfiguration( BuilderCommandLine args, string toolsPath, AddonBuilderConfigurationSection builderSettings, [NotNull] SteamUserData steamUserData)
        {
            if ( steamUserData == null )
            {
                throw new ArgumentNullException( "steamUserData" );
            }
            _steamUserData = steamUserData;

           
            // toolsPath and the default file name are joined by plain concatenation, so the
            // separator must already be in one of them.
            BinarizeExePath = string.IsNullOrEmpty(args.BinarizeExePath) ? toolsPath + builderSettings.DefaultBinarizeExe : args.BinarizeExePath;
            CfgConvertExePath = string.IsNullOrEmpty(args.CfgConvertExePath) ? toolsPath + builderSettings.DefaultCfgConvertExe : args.CfgConvertExePath;
            FilebankExePath = string.IsNullOrEmpty(args.FilebankExePath) ? toolsPath + builderSettings.DefaultFileBankExe : args.FilebankExePath;
            DssignfileExePath = string.IsNullOrEmpty(args.DssignfileExePath) ? toolsPath + builderSettings.DefaultDssignFileExe : args.DssignfileExePath;

            ProjectDir = args.Project;
            // Trimming the separator first keeps later Path.GetFileName calls from returning an
            // empty name. For example, "X:\MyMod\addons\myAddon\" becomes
            // "X:\MyMod\addons\myAddon".
            SourceDir = Path.GetFullPath(args.SourceDir.TrimEnd(Path.DirectorySeparatorChar));
            var dirAndFile = HandleDestDir(Path.GetFullPath(args.DestDir), SourceDir);
            DestDir = dirAndFile.DirectoryName;
            DestFilename = dirAndFile.FileName;
            PackOnly = args.PackOnly;
            ClearTemp = args.ClearTemp;
            // An empty project falls back to the source folder's parent.
            ProjectDir = HandleProjectDir(args.Project, SourceDir);
            // Uses the raw args.Project rather than the fallback above, so with no project given,
            // the prefix is the source folder's name.
            AddonPrefix = HandleAddonPrefix(args.Project, SourceDir, args.AddonPrefix );
            TempDir = args.TempDir;
            if( string.IsNullOrEmpty( TempDir ) )
            {
                TempDir = Path.Combine( Environment.GetFolderPath( Environment.SpecialFolder.LocalApplicationData ), "Temp" );
            }
            SignatureFile = args.SignatureFile;
            // On the command line, signing is turned on whenever a signature file is named.
            if (!string.IsNullOrEmpty(SignatureFile))
            {
                CreateSignature = true;
            }
            if( !string.IsNullOrEmpty( args.IncludeFileName ) )
            {
                try
                {
                    // A read or parse error is logged and rethrown, so construction fails.
                    WhiteList = ParseWhitelist( System.IO.File.ReadAllText( args.IncludeFileName ) );
                }
                catch (Exception e)
                {
                    Logger.Error(e);
                    throw;
                }
            }
            else
            {
                // A single entry that holds both patterns joined by ';'.
                WhiteList = new[] { "*.p3d;*.paa" };
            }

            Author = "";
            // The command-line path keeps the name already in the config.
            ResolveAuthorNameFunc = (cfgName, newName) => cfgName;
            Dependency = args.Dependency;
            if (string.IsNullOrWhiteSpace(args.ExcludeFile))
            {
                var fileBankFolder = Path.GetDirectoryName(FilebankExePath);
                // The backslash is hard-coded; this is the same fallback the settings constructor
                // uses.
                ExcludeListFilename = fileBankFolder + "\\exclude.lst";
            }
            else
            {
                ExcludeListFilename = args.ExcludeFile;
            }

            BinarizeAllTextures = args.BinarizeAllTextures;

            NoLogs = args.BinarizeNoLogs;

            AppId = args.BinarizeAppId;
        }

        public BuilderConfiguration( [NotNull] Properties.Settings settings, [NotNull] Func<string, string, string> resolveAuthorConflict)
        {
            if( settings == null ) { throw new ArgumentNullException( "settings" ); }
            if( resolveAuthorConflict == null ) { throw new  ArgumentNullException( "resolveAuthorConflict" ); }

            ResolveAuthorNameFunc = resolveAuthorConflict;
            ProjectDir = settings.Project;
            SourceDir = Path.GetFullPath(settings.SourceDir.TrimEnd(Path.DirectorySeparatorChar));

            var dirAndFile = HandleDestDir(settings.DestDir, SourceDir);
            DestDir = dirAndFile.DirectoryName;
            DestFilename = dirAndFile.FileName;
            // Settings store the opposite flag, so PackOnly is true when binarizing is off.
            PackOnly = !settings.Binarize;
            ClearTemp = settings.ClearTemp;
            NoLogs = settings.NoLogs;
            AppId = settings.AppId;
            ProjectDir = HandleProjectDir(settings.Project, SourceDir);
            AddonPrefix = HandleAddonPrefix( settings.Project, SourceDir, settings.AddonPrefix );
            TempDir = settings.TempDir;
            if( string.IsNullOrEmpty( TempDir ) )
            {
                TempDir = Path.Combine( Environment.GetFolderPath( Environment.SpecialFolder.LocalApplicationData ), "Temp" );
            }
            CreateSignature = settings.CreateSignature;
            // If signing is ticked but no file is set, signing is switched off, and SignatureFile,
            // which Builder checks, stays unset.
            if (CreateSignature)
            {
                SignatureFile = settings.SignatureFile;
                if (string.IsNullOrEmpty(SignatureFile))
                {
                    CreateSignature = false;
                }
            }

            WhiteList = ParseWhitelist( settings.WhiteList );
            BinarizeExePath = settings.BinarizeExePath;
            CfgConvertExePath = settings.CfgConvertExePath;
            FilebankExePath = settings.FilebankExePath;
            DssignfileExePath = settings.DssignfileExePath;
            
            _steamUserData = new SteamUserData { UserId = Steam.SteamHelper.Instance().UserSteamId, UserNick = Steam.SteamHelper.Instance().UserNick };
            // When the saved author equals the current Steam nickname, the Steam user id formatted
            // with "D" is used instead; otherwise the saved text is kept.
            Author = _steamUserData != null && settings.Author == _steamUserData.UserNick ? _steamUserData.UserId.ToString("D") : settings.Author;
            Dependency = settings.DependencyValue;
            ExcludeListFilename = settings.ExcludeFilePath;
            if (string.IsNullOrWhiteSpace(ExcludeListFilename))
            {
                var fileBankFolder = Path.GetDirectoryName(FilebankExePath);
                ExcludeListFilename = fileBankFolder + "\\exclude.lst";
            }
            BinarizeAllTextures = settings.BinarizeAllTextures;
        }

        public void Dump()
        {
            Logger.DebugFormat( "[SourceDir]={0}", SourceDir );
            Logger.DebugFormat( "[DestDir]={0}", DestDir );
            Logger.DebugFormat( "[Project]={0}", ProjectDir );
            Logger.DebugFormat( "[PackOnly]={0}", PackOnly );
            Logger.DebugFormat( "[AddonPrefix]={0}", AddonPrefix );
            Logger.DebugFormat( "[TempDir]={0}", TempDir );
            Logger.DebugFormat("[ClearTemp]={0}", ClearTemp);
            Logger.DebugFormat("[SignatureFile]={0}", SignatureFile);
            // The list is joined only when debug logging is on, so the string is not built for
            // nothing.
            if( Logger.IsDebugEnabled )
            {
                Logger.DebugFormat( "[WhiteList]={0}", WhiteList != null? string.Join( ",", WhiteList ) : "" );
            }
            Logger.DebugFormat( "[BinarizeExePath]={0}", BinarizeExePath );
            Logger.DebugFormat( "[CfgConvertExePath]={0}", CfgConvertExePath );
            Logger.DebugFormat( "[FilebankExePath]={0}", FilebankExePath );
            Logger.DebugFormat("[DssignfileExePath]={0}", DssignfileExePath);
            Logger.DebugFormat( "[Author]={0}", Author );
            Logger.DebugFormat( "[Dependency]={0}", Dependency );
            Logger.DebugFormat("[ExcludeFilename]={0}", ExcludeListFilename);
        }

        /// <summary>
        /// Splits on ',' or ';' and trims each item. For example, "*.p3d; *.paa,*.rtm" gives three
        /// patterns. Empty items are kept, and a null argument throws on Split.
        /// </summary>
        private static IEnumerable< string> ParseWhitelist( string whitelist )
        {
            return whitelist.Split( new[] { ',', ';' } ).Select( i => i.Trim() );
        }

        private struct DirAndFileInfo
        {
            public string DirectoryName;
            public string FileName;
        }

        /// <summary>
        /// Example: with destDir "D:\out" and source "X:\MyMod\addons\myAddon", the result is
        /// folder "D:\out" and file "myAddon.pbo". With destDir "D:\out\Addon.pbo", it is folder
        /// "D:\out" and file "Addon.pbo".
        /// </summary>
        private static DirAndFileInfo HandleDestDir([NotNull]string destDir, [NotNull]string srcDir)
        {
            if (string.IsNullOrWhiteSpace(destDir)) throw new ArgumentException("destDir");
            if (string.IsNullOrWhiteSpace(srcDir)) throw new ArgumentException("srcDir");

            // Adding a separator makes GetDirectoryName return the folder itself; a ".pbo" path
            // is split into its folder and file name below.
            var result = new DirAndFileInfo
            {
                DirectoryName = Path.GetDirectoryName(destDir + Path.DirectorySeparatorChar)
            };

            if (string.Equals(Path.GetExtension(destDir), ".pbo", StringComparison.InvariantCultureIgnoreCase))
            {
                result.DirectoryName = Path.GetDirectoryName(destDir);
                result.FileName  = Path.GetFileName(destDir);
            }
            else
            {
                result.FileName = Path.GetFileName(srcDir.TrimEnd(Path.DirectorySeparatorChar)) + ".pbo";
            }

            return result;
        }

        /// <summary>
        /// An explicit project wins; otherwise the source's parent is used, e.g. "X:\MyMod\addons"
        /// for "X:\MyMod\addons\myAddon".
        /// </summary>
        private static string HandleProjectDir( string projectDir, string sourceDir )
        {
            if( !string.IsNullOrEmpty( projectDir ) )
            {
                return projectDir;
            }
            return Path.GetDirectoryName( sourceDir.TrimEnd( Path.DirectorySeparatorChar ) );
        }

        private static string HandleAddonPrefix( string projectDir, string sourceDir, string addonPrefix)
        {
            if ( !string.IsNullOrEmpty( addonPrefix ) )
            {
                return addonPrefix;
            }
            if( string.IsNullOrEmpty( projectDir ) )
            {
                return Path.GetFileName(sourceDir.TrimEnd(Path.DirectorySeparatorChar));
            }
            // The prefix test ignores case, and the paths must differ after normalising. Example:
            // project "X:\MyMod" and source "X:\MyMod\addons\myAddon" give "addons\myAddon". A
            // source equal to the project or outside it falls through to the source folder's name.
            if( sourceDir.ToLowerInvariant().StartsWith( projectDir.ToLowerInvariant() ) && projectDir.NormalizePath() != sourceDir.NormalizePath() )
            {
                return sourceDir.Substring( projectDir.Length ).TrimStart( Path.DirectorySeparatorChar );
            }
            return Path.GetFileName(sourceDir.TrimEnd(Path.DirectorySeparatorChar));
        }

    }
}
