/*
 * Converts every addon config found under the source tree to binary form in a temp tree, running
 * the config converter executable once per file and stage. ExecuteImpl runs three stages in order.
 * Each config file found is converted to text under TempPath at the same relative path. Each text
 * file is then rewritten with author, dependency and time metadata, and each is converted back to
 * binary beside it. Every stage checks CancelationPending between steps and returns false with a
 * cancelled or failing result to stop the chain. The one ProcessStartInfo is shared by all runs,
 * so its Arguments are rewritten before each StartProcess, and the text files are deleted
 * afterwards whatever the outcome.
 */
using log4net;
using SharedResources;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using Utils;

namespace AddonBuilder.Tasks
{
    public class CfgConvertTask : ProcessBuildTask
    {
        private static readonly ILog Logger = log4net.LogManager.GetLogger("CfgConvertTask");
        private static readonly ILog UserLogger = log4net.LogManager.GetLogger("user");

        private string TempPath { get; set; }
        private string SourcePath { get; set; }
        private string ProjectPath { get; set; }
        private string Author { get; set; }
        private string Dependency { get; set; }
        /// <summary>
        /// Passed with Author to SetAuthor on the metadata helper; the constructor rejects null.
        /// </summary>
        private Func<string, string, string> AuthorResolution { get; set; }

        public CfgConvertTask(string cfgConvertExe, string tempPath, string sourcePath, string projectPath, string author, Func<string, string, string> authorResolution, string dependency) : base(cfgConvertExe)
        {
            TaskId = (int)TaskIds.CfgConvert;
            if (!File.Exists(cfgConvertExe)) throw new ArgumentException("cfgConvertExe");
            Logger.DebugFormat("[cfgConvertExe]={0}", cfgConvertExe);
            if (tempPath == null) throw new ArgumentNullException("tempPath");
            if (tempPath.Length == 0) throw new ArgumentException("tempPath");
            TempPath = tempPath;
            Logger.DebugFormat("[tempPath]={0}", TempPath);
            if (sourcePath == null) throw new ArgumentNullException("sourcePath");
            if (sourcePath.Length == 0) throw new ArgumentException("sourcePath");
            SourcePath = sourcePath;
            Logger.DebugFormat("[sourcePath]={0}", SourcePath);
            // ProjectPath may be null or empty; in that case the converter runs in SourcePath
            // instead.
            ProjectPath = projectPath;
            Logger.DebugFormat("[projectPath]={0}", ProjectPath);
            if (author == null) throw new ArgumentNullException("author");
            Author = author;
            if (authorResolution == null) throw new ArgumentNullException("authorResolution");
            AuthorResolution = authorResolution;
            Dependency = dependency;
        }

        protected override BuildTaskResult<int> ExecuteImpl(object state)
        {
            // Declared outside the try, so the finally block can clean up whatever list
            // FindAndConvertToText produced, even when a later stage fails, is cancelled or
            // throws.
            System.Collections.Generic.List<string> configTxtPath = null;
            try
            {
                UserLogger.Info("Converting configs ...");

                BuildTaskResult<int> result;
                // Each stage returns false with result set when it stops. Result is null only when
                // the stage succeeded.
                if (!FindAndConvertToText(out configTxtPath, out result)) return result;
                if (!HandleConfig(configTxtPath, out result)) return result;
                if (!ConvertToBin(configTxtPath, out result)) return result;

                UserLogger.Info("Done.");
                return new BuildTaskResult<int> { Result = 0 };
            }
            finally
            {
                // The list is filled through an out parameter, so files converted before a cancel
                // or error are also deleted. It is null only when the search stopped before
                // creating the list.
                if (configTxtPath != null) DeleteTmpFiles(configTxtPath);
            }
        }

        private bool FindAndConvertToText(out List<string> configTxtPath, out BuildTaskResult<int> result)
        {
            configTxtPath = null;

            if (CancelationPending)
            {
                result = new BuildTaskResult<int> {Cancelled = true};
                return false;
            }

            // The current directory is switched to SourcePath only so the enumeration below yields
            // relative paths such as .\a\b; it is restored right after.
            string current = Directory.GetCurrentDirectory();
            Directory.SetCurrentDirectory(SourcePath);
            if (string.IsNullOrEmpty(ProjectPath)) ProcessStartInfo.WorkingDirectory = SourcePath;
            else ProcessStartInfo.WorkingDirectory = ProjectPath;
            List<string> paths =
                Directory.EnumerateDirectories(".", "*", SearchOption.AllDirectories).ToList();
            // The empty entry makes the loop also check SourcePath itself for a config file.
            paths.Add(string.Empty);
            Directory.SetCurrentDirectory(current);

            if (CancelationPending)
            {
                result = new BuildTaskResult<int> { Cancelled = true };
                return false;
            }
            configTxtPath = new List<string>();
            foreach (var path in paths)
            {
                if (CancelationPending)
                {
                    result = new BuildTaskResult<int>() { Cancelled = true };
                    return false;
                }
                // Turns .\a\b into a\b, and the empty root entry into an empty string, so
                // Path.Combine keeps it under SourcePath and TempPath.
                string relativeDir = path.TrimStart('.').TrimStart('\\', Path.DirectorySeparatorChar);
                string file = Path.Combine(SourcePath, relativeDir).TrimEnd('\\') + Path.DirectorySeparatorChar +
                              SharedConstants.PboConfigFilename;
                if (File.Exists(file))
                {
                    if (CancelationPending)
                    {
                        result = new BuildTaskResult<int> { Cancelled = true };
                        return false;
                    }
                    // The text copy mirrors the source layout. For example, the config in
                    // SourcePath\a\b is written to TempPath\a\b\config.txt.
                    string tmpPath = Path.Combine(TempPath, relativeDir);
                    Directory.CreateDirectory(tmpPath);

                    UserLogger.InfoFormat(" - Converting cfg \"{0}\"", file);
                    ProcessStartInfo.Arguments = $"-txt -dst \"{tmpPath}\\config.txt\" \"{file}\"";
                    var convertResult = StartProcess();
                    if (convertResult.Cancelled)
                    {
                        result = new BuildTaskResult<int>() {Cancelled = true};
                        return false;
                    }
                    // A non-zero exit code stops the whole search, and the converter's result is
                    // handed back so the caller sees that code.
                    if (convertResult.Result != 0)
                    {
                        UserLogger.ErrorFormat("CfgConvert returned error. Canceling... [result]={0}", convertResult.Result);
                        PrintErrors(convertResult);
                        result = convertResult;
                        return false;
                    }
                    // Records the text file for the later stages and for deletion in ExecuteImpl.
                    configTxtPath.Add(tmpPath + "\\config.txt");
                }
            }
            result = null;
            return true;
        }

        /// <summary>
        /// Takes each config.txt prepared by the earlier stages and writes the binarized config
        /// file named in SharedConstants into the same folder. The binary files therefore remain in
        /// the temp tree after the text files are deleted.
        /// </summary>
        private bool ConvertToBin(List<string> configTxtPath, out BuildTaskResult<int> result)
        {
            foreach (string configTxt in configTxtPath)
            {
                if (CancelationPending)
                {
                    result = new BuildTaskResult<int>() {Cancelled = true};
                    return false;
                }
                UserLogger.InfoFormat(" - Converting cfg \"{0}\"", configTxt);
                ProcessStartInfo.Arguments = $"-bin -dst \"{Path.GetDirectoryName(configTxt)}{Path.DirectorySeparatorChar}{SharedConstants.PboBinarizedConfigFilename}\" \"{configTxt}\"";
                var convertResult = StartProcess();
                if (convertResult.Cancelled)
                {
                    result = new BuildTaskResult<int>() { Cancelled = true };
                    return false;
                }
                if (convertResult.Result != 0)
                {
                    UserLogger.ErrorFormat("CfgConvert returned error. Canceling... [result]={0}", convertResult.Result);
                    PrintErrors(convertResult);
                    result = convertResult;
                    return false;
                }
                UserLogger.Info("Converting done.");

                if (CancelationPending)
                {
                    result = new BuildTaskResult<int> { Cancelled = true };
                    return false;
                }
            }
            result = null;
            return true;
        }

        private bool HandleConfig(List<string> configTxtPath, out BuildTaskResult<int> result)
        {
            // One helper instance is reused for every file; each iteration loads new content into
            // it before setting metadata.
            var pboConfigFile = new PBOMetaDataHelper("", "cfgMods");
            // When the source tree has no config, a fresh one holding only the metadata is
            // generated at the TempPath root. It is added to the same list, so ConvertToBin
            // binarizes it and ExecuteImpl deletes it.
            if (configTxtPath.Count == 0)
            {
                string configTxt = TempPath + Path.DirectorySeparatorChar + "config.txt";
                Directory.CreateDirectory(Path.GetDirectoryName(configTxt));
                pboConfigFile
                    .SetAuthor(Author, AuthorResolution)
                    .SetDependency(Dependency)
                    .SaveTime();
                string pboContent = pboConfigFile.GetResult();
                File.WriteAllText(configTxt, pboContent);
                configTxtPath.Add(configTxt);
            }
            else
            {
                foreach (string path in configTxtPath)
                {
                    if (CancelationPending)
                    {
                        result = new BuildTaskResult<int> { Cancelled = true };
                        return false;
                    }
                    byte[] pboContent = File.ReadAllBytes(path);
                    pboConfigFile.Load(pboContent);
                    pboConfigFile.SetAuthor(Author, AuthorResolution).SetDependency(Dependency).SaveTime();
                    string str = pboConfigFile.GetResult();
                    // File.CreateText truncates the file, so the text is fully replaced by the
                    // helper's output.
                    using (StreamWriter streamWriter = File.CreateText(path)) streamWriter.Write(str);
                    if (CancelationPending)
                    {
                        result = new BuildTaskResult<int> { Cancelled = true };
                        return false;
                    }
                }
            }
            result = null;
            return true;
        }

        /// <summary>
        /// Only the text files are removed. A missing file or directory is logged and skipped. Any
        /// other error is logged and rethrown, leaving later files in the list in place.
        /// </summary>
        private void DeleteTmpFiles(List<string> configTxtPath)
        {
            foreach (string file in configTxtPath)
            {
                try
                {
                    if (File.Exists(file)) File.Delete((file));
                }
                catch (FileNotFoundException e)
                {
                    Logger.Error(e);
                }
                catch (DirectoryNotFoundException e)
                {
                    Logger.Error(e);
                }
                catch (Exception e)
                {
                    Logger.Error(e);
                    throw;
                }
            }
        }
    }
}
