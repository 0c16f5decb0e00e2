using System;

namespace Utils
{
    /// <summary>
    /// Raises an event that carries no data (EventArgs.Empty); an event without handlers is skipped.
    /// </summary>
    public static class EventWithoutDataExtensions
    {
        public static void Raise(this EventHandler<EventArgs> handler, object sender)
        {
            handler?.Invoke(sender, EventArgs.Empty);
        }
    }
}
