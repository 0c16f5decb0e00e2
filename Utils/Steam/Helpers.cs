using System;
using System.Globalization;

namespace Utils.Steam
{
    public static class Helpers
    {
        /// <summary>
        /// Makes the Steam client API of this process start under the given app id (the SteamAppId
        /// environment variable, which the API reads when it initializes).
        /// </summary>
        public static void ForceSteamAppId(uint appId)
        {
            Environment.SetEnvironmentVariable("SteamAppId", appId.ToString(CultureInfo.InvariantCulture));
            Environment.SetEnvironmentVariable("SteamGameId", appId.ToString(CultureInfo.InvariantCulture));
        }
    }
}
