using System.Threading.Tasks;

namespace Utils.Threading
{
    /// <summary>
    /// A manual-reset event that is awaited instead of blocked on. Waiters resume on the thread
    /// pool, never inside the thread that calls Set.
    /// </summary>
    public class AsyncManualResetEvent
    {
        private readonly TaskCompletionSource<bool> _tcs = new TaskCompletionSource<bool>(TaskCreationOptions.RunContinuationsAsynchronously);

        public Task WaitAsync()
        {
            return _tcs.Task;
        }

        public void Set()
        {
            _tcs.TrySetResult(true);
        }
    }
}
