using System;

namespace LibCommon.Helpers
{
    public static class Steam
    {
        /// <summary>
        /// Clears the app and game ids the Steam client leaves in this process's environment, so the
        /// tools started next are not followed by Steam as the running game.
        /// </summary>
        public static void NoFollow()
        {
            foreach (var name in new[] { "SteamAppId", "SteamGameId", "SteamOverlayGameId" })
                Environment.SetEnvironmentVariable(name, null);
        }
    }
}
