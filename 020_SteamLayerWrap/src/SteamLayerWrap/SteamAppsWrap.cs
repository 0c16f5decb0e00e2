/*
 * Holds a native apps interface pointer supplied after construction through Init.
 */
using System;
using Steam;
using Utils;

namespace SteamLayerWrap
{
    public class SteamAppsWrap
    {
        private static log4net.ILog _logger = log4net.LogManager.GetLogger( "SteamAppsWrap" );

        private unsafe ISteamApps* _apps;
        public SteamAppsWrap()
        {
        }
        /// <summary>
        /// Rejects null with ArgumentNullException and keeps any earlier pointer.
        /// </summary>
        public unsafe void Init(ISteamApps *apps)
        {
            if (apps == null)
            {
                throw new ArgumentNullException("apps");
            }
            _apps = apps;
        }
    }
}
