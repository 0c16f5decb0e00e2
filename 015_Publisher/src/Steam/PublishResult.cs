/*
 * Holds a SteamId set in the constructor; its setter is private.
 */
using System;

namespace Publisher.Steam
{
    public class PublishResult
    {
        public ulong SteamId { get; private set; }

        public PublishResult(UInt64 steamId)
        {
            SteamId = steamId;
        }
    }
}
