namespace AddonBuilder
{
    using System;
    using Tasks;

    /// <summary>
    ///     Class to pass parameters when building of addon has been completed
    /// </summary>
    public class BuildCompleteArgs<T> : EventArgs
    {
        /// <summary>Initializes a new instance of the BuildCompleteArgs class.</summary>
        public BuildCompleteArgs(T result)
        {
            // Set once here; the private setter keeps handlers seeing the build's own result.
            Result = result;
        }

        /// <summary>
        ///     Build task result.
        /// </summary>
        public T Result { get; private set; }
    }
}
