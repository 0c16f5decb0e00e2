/*
 * Carries a join request's server string and password to handlers; the constructor sets both and
 * both stay writable.
 */
using System;
using SteamLayer.Callback;

namespace SteamLayerWrap
{
    public class GameJoinRequestedArgs : EventArgs
    {
        public GameJoinRequestedArgs(string server, string password)
        {
            Server = server;
            Password = password;
        }

        public string Server { get; set; }
        public string Password { get; set; }
    }
}
