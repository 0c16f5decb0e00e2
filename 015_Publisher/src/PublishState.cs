/*
 * Values passed to IPublishProgressReporter.SetState to mark publish stages.
 */
namespace Publisher
{
    public enum PublishState
    {
        Started,
        Completed,
        Failed,
        CopyingToTempDirectory,
        PublishingToSteamWorkshop,
        CopyingFile,
        Progress
    }
}
