using System;
using System.Collections.Generic;

namespace AddonBuilder.Tasks
{
    /// <summary>
    /// What a task returns: its result code (0 is success), whether it was cancelled, the id of the
    /// task that failed, and what the tool wrote to its error output.
    /// </summary>
    public class BuildTaskResult<T>
    {
        public T Result { get; set; }

        public bool Cancelled { get; set; }

        public int TaskId { get; set; }

        public Exception Exception { get; set; }

        public List<string> ErrorOutput { get; set; } = new List<string>();
    }
}
