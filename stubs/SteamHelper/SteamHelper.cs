// Stand-in for the Steam client as the addon builder reaches it (Steam.SteamHelper): the signed-in user
// and the folder the tools app is installed in. Steam is a host and is not rebuilt. Here the signed-in user
// is the user of this machine, and the tools folder is the one the suite's installer registered
// (HKEY_CURRENT_USER\Software\Bohemia Interactive\arma 3 tools, value "path"); none when it is not there.
using System;
using Microsoft.Win32;

namespace Steam
{
    public class SteamHelper
    {
        private static readonly object Sync = new object();
        private static SteamHelper _instance;

        public static SteamHelper Instance()
        {
            lock (Sync) return _instance ?? (_instance = new SteamHelper());
        }

        public bool IsInitialized { get; private set; }

        public string Arma3ToolsPath { get; private set; }

        public string UserNick { get; private set; }

        public ulong UserSteamId { get; private set; }

        /// <summary>
        /// Connects to the client: reads the tools folder and the user. The id is the individual
        /// account base plus a number taken from the user name, the same on every start.
        /// </summary>
        public void Init()
        {
            Arma3ToolsPath = Registry.GetValue(@"HKEY_CURRENT_USER\Software\Bohemia Interactive\arma 3 tools", "path", null) as string;
            UserNick = Environment.UserName;
            uint account = 0;
            foreach (char c in UserNick) account = account * 31 + c;
            UserSteamId = 76561197960265728UL + account;
            IsInitialized = true;
        }
    }
}
