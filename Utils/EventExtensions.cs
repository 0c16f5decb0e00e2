using System;

namespace Utils
{
    public static class EventExtensions
    {
        /// <summary>
        /// Calls the handler when anyone is subscribed; does nothing for a null handler.
        /// </summary>
        public static void Raise<T>(this EventHandler<T> handler, object sender, T e)
        {
            handler?.Invoke(sender, e);
        }
    }
}
