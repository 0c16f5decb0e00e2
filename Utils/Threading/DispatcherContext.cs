using System;
using System.Windows.Threading;

namespace Utils.Threading
{
    /// <summary>
    /// The context of a WPF dispatcher: on its own thread the action runs at once, from any other
    /// thread it is handed to the dispatcher and waited for.
    /// </summary>
    public class DispatcherContext : IContext
    {
        private readonly Dispatcher _dispatcher;

        public DispatcherContext(Dispatcher dispatcher)
        {
            if (dispatcher == null) throw new ArgumentNullException("dispatcher");
            _dispatcher = dispatcher;
        }

        /// <summary>
        /// The dispatcher of the calling thread (the user interface thread when called from there).
        /// </summary>
        public static DispatcherContext FromCurrentDispatcher()
        {
            return new DispatcherContext(Dispatcher.CurrentDispatcher);
        }

        public void Invoke(Action action)
        {
            if (_dispatcher.CheckAccess())
            {
                action();
            }
            else
            {
                _dispatcher.Invoke(action);
            }
        }
    }
}
