/*
 * Event data carrying a server's IP and query port as plain ints.
 */
using System;

namespace SteamLayerWrap
{
    public class ServerRulesFailedToRespondEventArgs : EventArgs
    {
        public int IP { get; set; }
        public int QueryPort { get; set; }
    }
}
