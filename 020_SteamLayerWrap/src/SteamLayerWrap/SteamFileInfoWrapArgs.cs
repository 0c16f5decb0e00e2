/*
 * Internal event arguments carrying one file-info object. The constructor rejects null, though the
 * public Info setter can assign null later.
 */
using System;



namespace SteamLayerWrap
{
    class SteamFileInfoWrapArgs : EventArgs
    {
        SteamFileInfoWrap _info;

        public SteamFileInfoWrapArgs(SteamFileInfoWrap info)
        {
            if (info == null)
                throw new ArgumentNullException("info");

            Info = info;
        }

        public SteamFileInfoWrap Info { get { return _info; } set { _info = value; } }
    }
};
