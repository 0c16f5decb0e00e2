/*
 * Receives publish updates: state changes with an optional parameter, integer progress, the final
 * published id and cleanup errors.
 */
using System;

namespace Publisher
{
    public interface IPublishProgressReporter
    {
        void SetState(PublishState state);
        void SetState(PublishState state, object param);
        void SetProgress(int progress);

        void SetCompleted(UInt64 publishedId);

        void ReportCleanupError(Exception exception);
    }
}
