/*
 * Prepares an addon source folder for packing by writing a BIS_AddonInfo.hpp with author,
 * dependency and save-time metadata next to the main config, and making that config include it.
 * ExecuteImpl first picks the config, then writes the include file into its folder, then puts the
 * #include line at the top of the config, or creates a new config at the source root holding only
 * that line. Running it again rewrites the info file but leaves a config that already includes it
 * unchanged.
 */
using System;
using System.IO;
using System.Linq;
using Utils;
using log4net;
using SharedResources;

namespace AddonBuilder.Tasks
{
    public class PackOnlyCfgTask : BuildTask<BuildTaskResult<int>>
    {
        private static readonly ILog Logger = LogManager.GetLogger(typeof(PackOnlyCfgTask).Name);
        private static readonly ILog UserLogger = LogManager.GetLogger("user");
        private string SourcePath { get; set; }
        private string Author { get; set; }
        private string Dependency { get; set; }
        private const string BisAddoninfoHpp = "BIS_AddonInfo.hpp";
        
        public PackOnlyCfgTask(string sourcePath, string author, string dependency)
        {
            if (sourcePath == null) throw new ArgumentNullException("sourcePath");
            if (sourcePath.Length == 0) throw new ArgumentException("sourcePath");
            SourcePath = sourcePath;
            Logger.DebugFormat("[sourcePath]={0}", SourcePath);
            
            if (author == null) throw new ArgumentNullException("author");
            // BIS_AddonInfo_Author is a string class, so any characters are allowed.
            Author = author;   
            Dependency = dependency;
        }

        protected override BuildTaskResult<int> ExecuteImpl(object state)
        {
            // Find the main config
            var configPath = CfgTaskUtils.FindConfigs(SourcePath).OrderBy(c => c).FirstOrDefault();
            // With no config, the info file goes to the source root, the same place
            // WriteMainConfig then creates the config.
            var configDir = configPath == null ? SourcePath : Path.GetDirectoryName(configPath);
            
            // Create an include file with info about the author and dependency
            WriteAddonInfo(configDir);

            WriteMainConfig(configPath);
            
            return new BuildTaskResult<int>();
        }

        private void WriteMainConfig(string configCppPath)
        {
            var includeString = string.Format("#include \"{0}\"\r\n", BisAddoninfoHpp);
            var newCfgContents = includeString;
            // A null path means no config was found, so a new config is created at the source root
            // with just the include line.
            if (configCppPath == null) configCppPath = SourcePath + Path.DirectorySeparatorChar + SharedConstants.PboConfigFilename;
            else
            {
                // Upgrade if already exists, or there will be another wild #include line in the end
                var oldCfgContents = File.ReadAllText(configCppPath);
                // The exact include string, trailing CRLF included, is searched; a config already
                // holding it is written back as it was.
                if (!oldCfgContents.Contains(includeString)) newCfgContents += oldCfgContents;
                else newCfgContents = oldCfgContents;
            }

            File.WriteAllText(configCppPath, newCfgContents);
        }
        
        private void WriteAddonInfo([NotNull]string path)
        {
            // The folder is the source root or an existing config's folder, so this fails only if
            // the source root itself is missing.
            if (!Directory.Exists(path)) throw new ArgumentException();
            string filePath = path + Path.DirectorySeparatorChar + BisAddoninfoHpp;
            var writer = new PBOMetaDataHelper("", "BIS_AddonInfo");
            
            // The callback given to SetAuthor returns this task's Author whatever its two
            // arguments are.
            writer.SetAuthor(Author, (o, n) => Author).SetDependency(Dependency).SaveTime();

            var fileContents = writer.GetResult();
            File.WriteAllText(filePath, fileContents);
        }
    }
}
