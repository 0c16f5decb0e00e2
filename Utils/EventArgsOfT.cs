using System;

namespace Utils
{
    /// <summary>
    /// Event data that is one value.
    /// </summary>
    public class EventArgs<T> : EventArgs
    {
        public EventArgs(T parameter)
        {
            Parameter = parameter;
        }

        public T Parameter { get; private set; }
    }
}
