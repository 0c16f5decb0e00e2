using System;
using System.Net.NetworkInformation;
using System.Threading;

namespace Utils
{
    public enum ConnectionStatus
    {
        Unknown,
        Available,
        Unavailable,
    }

    /// <summary>
    /// Watches whether the computer has a network connection while a long operation runs.
    /// </summary>
    public interface IConnectionChecker
    {
        event EventHandler<EventArgs<ConnectionStatus>> StatusChanged;

        ConnectionStatus Status { get; }

        void StartChecking(TimeSpan interval);

        void StopChecking();
    }

    /// <summary>
    /// Checks the connection at a fixed interval, on a timer thread, and raises StatusChanged there
    /// each time the status differs from the last check. Stopping twice is harmless.
    /// </summary>
    public class ConnectionChecker : IConnectionChecker
    {
        private readonly Func<bool> _isAvailable;
        private readonly object _lock = new object();
        private Timer _timer;

        public ConnectionChecker()
            : this(NetworkInterface.GetIsNetworkAvailable)
        {
        }

        /// <summary>
        /// isAvailable answers whether there is a connection now.
        /// </summary>
        public ConnectionChecker(Func<bool> isAvailable)
        {
            _isAvailable = isAvailable;
        }

        public event EventHandler<EventArgs<ConnectionStatus>> StatusChanged;

        public ConnectionStatus Status { get; private set; }

        public void StartChecking(TimeSpan interval)
        {
            lock (_lock)
            {
                StopChecking();
                _timer = new Timer(state => Check(), null, TimeSpan.Zero, interval);
            }
        }

        public void StopChecking()
        {
            lock (_lock)
            {
                if (_timer != null)
                {
                    _timer.Dispose();
                    _timer = null;
                }
            }
        }

        /// <summary>
        /// One check: updates Status and raises StatusChanged when it changed.
        /// </summary>
        public void Check()
        {
            var status = _isAvailable() ? ConnectionStatus.Available : ConnectionStatus.Unavailable;
            if (status == Status)
            {
                return;
            }

            Status = status;
            StatusChanged.Raise(this, new EventArgs<ConnectionStatus>(status));
        }
    }
}
