using System.Diagnostics;
using System.Globalization;

namespace Utils.Steam
{
    public static class SteamBrowserUtils
    {
        public const string ItemPageUrl = "https://steamcommunity.com/sharedfiles/filedetails/?id=";

        /// <summary>
        /// The address of a workshop item's page: in the Steam client's own browser
        /// (steam://url/CommunityFilePage/id) or on the web.
        /// </summary>
        public static string GetAddonPageUrl(ulong publishedId, bool useSteamClient)
        {
            var id = publishedId.ToString(CultureInfo.InvariantCulture);
            return useSteamClient ? "steam://url/CommunityFilePage/" + id : ItemPageUrl + id;
        }

        /// <summary>
        /// Opens the item's page with the program the system has for the address.
        /// </summary>
        public static void OpenAddonPageImpl(ulong publishedId, bool useSteamClient)
        {
            Process.Start(GetAddonPageUrl(publishedId, useSteamClient));
        }
    }
}
