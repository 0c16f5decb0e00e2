using System;

namespace Utils.Threading
{
    /// <summary>
    /// Where work that touches the user interface runs (its thread).
    /// </summary>
    public interface IContext
    {
        /// <summary>
        /// Runs the action in the context and returns when it has run.
        /// </summary>
        void Invoke(Action action);
    }
}
