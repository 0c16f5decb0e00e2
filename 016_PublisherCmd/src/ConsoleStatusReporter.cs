/*
 * Reports publishing progress on the console as lines starting with "- ", showing the state and an
 * optional parameter. Progress percentages are dropped, and completion and cleanup errors print
 * fixed text without the item id or the exception details.
 */
using System;
using Publisher;

namespace PublisherCmd
{
    public class ConsoleStatusReporter : IPublishProgressReporter
    {
        public void SetState(PublishState state)
        {
            Console.WriteLine("- {0}", state);
        }

        public void SetState(PublishState state, object param)
        {
            Console.WriteLine("- {0} ({1})", state, param);
        }

        public void SetProgress(int progress)
        {
        }

        public void SetCompleted(ulong publishedId)
        {
            Console.WriteLine("- Completed");
        }

        public void ReportCleanupError(Exception exception)
        {
            Console.WriteLine("- Cleanup error");
        }
    }
}
