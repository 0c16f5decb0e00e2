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

        /// <summary>The game's folder of the Steam install, "" when Steam is not registered.</summary>
        public static string GamePath(string game)
        {
            var steam = Microsoft.Win32.Registry.GetValue(@"HKEY_CURRENT_USER\Software\Valve\Steam", "SteamPath", null) as string;
            return Extension_methods.StringExtensionMethods.IsNullOrEmpty(steam) ? "" : System.IO.Path.Combine(steam, "steamapps", "common", game);
        }
    }
}
