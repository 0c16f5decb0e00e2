/*
 * Dispatcher extension that runs the given action at once, synchronously, on the calling thread.
 */
using System.Windows.Threading;

namespace SharedResources.Mvvm
{
    public static class WPFControlThreadingExtensions
    {

        public static void InvokeIfRequired(this Dispatcher dispatcher, System.Action action
, DispatcherPriority priority)
        {
            action();
        }

    }
}
