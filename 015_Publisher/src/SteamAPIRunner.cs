using System.Threading;
using SteamLayerWrap;
using Utils;

namespace Publisher
{
    /// <summary>
    /// Pumps the Steam callbacks: calls Simulate on a background thread until Stop. The thread does
    /// not keep the process alive. Simulate runs outside the wrapper's lock: its callbacks may wait
    /// for the UI thread (the facade's Invoke), which may itself be waiting for that lock.
    /// </summary>
    public class SteamAPIRunner
    {
        private readonly LockedWrapper<ISteamAPIWrap> _api;
        private volatile bool _stop;
        private Thread _thread;

        public SteamAPIRunner(LockedWrapper<ISteamAPIWrap> api)
        {
            _api = api;
        }

        public void Run()
        {
            _stop = false;
            _thread = new Thread(() =>
            {
                while (!_stop)
                {
                    _api.Do(api => api).Simulate();
                    Thread.Sleep(20);
                }
            }) { IsBackground = true, Name = "SteamAPIRunner" };
            _thread.Start();
        }

        public void Stop()
        {
            _stop = true;
            _thread?.Join();
        }
    }
}
