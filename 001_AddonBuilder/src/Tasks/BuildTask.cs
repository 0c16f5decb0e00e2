namespace AddonBuilder.Tasks
{
    /// <summary>
    /// One step of the build. Execute runs ExecuteImpl with the state the builder hands to every
    /// step; CancelAsync only raises CancelationPending, which the step checks.
    /// </summary>
    public abstract class BuildTask<T> : IBuildTask<T>
    {
        private readonly object _cancelSync = new object();
        private bool _cancelationPending;

        /// <summary>Copied into a failed result by the builder; -1 for steps without a tool.</summary>
        public int TaskId { get; protected set; } = -1;

        public bool CancelationPending
        {
            get { lock (_cancelSync) return _cancelationPending; }
        }

        public T Execute(object state)
        {
            return ExecuteImpl(state);
        }

        public virtual void CancelAsync()
        {
            lock (_cancelSync) _cancelationPending = true;
        }

        protected abstract T ExecuteImpl(object state);
    }
}
