/*
 * Event data carrying the outcome of Steam initialization, set once at construction.
 */
namespace Publisher
{
    using System;

    public class SteamInitializedEventArgs : EventArgs
    {
        public SteamInitStatus Status { get; private set; }

        public SteamInitializedEventArgs(SteamInitStatus status)
        {
            Status = status;
        }
    }
}
