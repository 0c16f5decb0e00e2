/*
 * Moves a built PBO file from its source path to a destination path, replacing any file already
 * there. The constructor requires a non-empty source and a non-empty rooted destination, and the
 * move creates the destination folder first.
 */
using log4net;
using System;
using System.IO;
using Utils;

namespace AddonBuilder.Tasks
{
  class CopyPBOTask : BuildTask<BuildTaskResult<int>>
  {
    private static readonly ILog Logger = log4net.LogManager.GetLogger("BinarizeTask");
    private static readonly ILog UserLogger = log4net.LogManager.GetLogger("user");

    public string SourceFile { get; private set; }
    public string DestinationFile { get; private set; }

    public CopyPBOTask(string sourceFile, string destinationFile)
    {
      if (string.IsNullOrEmpty(sourceFile)) throw new ArgumentException("sourceFile");
      SourceFile = sourceFile;
      Logger.DebugFormat("[SourceFile]={0}", SourceFile);
      if (string.IsNullOrEmpty(destinationFile)) throw new ArgumentException("destinationFile");
      if (!Path.IsPathRooted(destinationFile)) throw new ArgumentException("destinationFile");
      DestinationFile = destinationFile;
      Logger.DebugFormat("[DestinationFile]={0}", DestinationFile);
    }

    protected override BuildTaskResult<int> ExecuteImpl(object state)
    {
      UserLogger.InfoFormat("Copying PBO. [source]={0}, [dest]={1}", SourceFile, DestinationFile);
      // When both paths normalize to the same file, nothing is done; otherwise the delete below
      // would remove the source itself before the move.
      if (SourceFile.NormalizePath() != DestinationFile.NormalizePath())
      {
        Directory.CreateDirectory(Path.GetDirectoryName(DestinationFile));
        // File.Move fails when the destination exists, so it is deleted first; File.Delete does
        // not throw when the file is absent.
        File.Delete(DestinationFile);
        File.Move(SourceFile, DestinationFile);
      }
      UserLogger.Info("Done.");
      return new BuildTaskResult<int> { Result = 0 };
    }
  }
}
