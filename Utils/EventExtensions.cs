using System;

namespace Utils
{
    /// <summary>
    /// Raises an event through a copy of its delegate, so an event without handlers (null) is skipped.
    /// </summary>
    public static class EventExtensions
    {
        public static void Raise(this EventHandler handler, object sender, EventArgs e)
        {
            handler?.Invoke(sender, e);
        }

        public static void Raise<T>(this EventHandler<T> handler, object sender, T e)
        {
            handler?.Invoke(sender, e);
        }
    }
}
