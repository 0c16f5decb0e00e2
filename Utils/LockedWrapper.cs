using System;

namespace Utils
{
    /// <summary>
    /// Holds an object that may be used from several threads: every call goes through Do, one
    /// at a time, under a lock on the wrapper.
    /// </summary>
    public class LockedWrapper<T>
    {
        private readonly object _lock = new object();
        private readonly T _value;

        public LockedWrapper(T value)
        {
            _value = value;
        }

        public void Do(Action<T> action)
        {
            lock (_lock)
            {
                action(_value);
            }
        }

        public TResult Do<TResult>(Func<T, TResult> func)
        {
            lock (_lock)
            {
                return func(_value);
            }
        }
    }
}
