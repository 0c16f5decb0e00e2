// Stand-in for the native side that some of 020_SteamLayerWrap's managed files name (README, "Not built"): the
// Steam structs whose fields SteamClientState, SteamStatusChangedArgs and DownloadProgressWrap copy, the native
// objects that RichPresenceWrap, SteamAppsWrap, ServerFavoritesServiceWrap and StatisticsIdManagerWrap only keep
// a pointer to, the namespaces of native types that UGCDownloadProgressArgs and GameJoinRequestedArgs import, and
// the half of msclr's NativeCharBuffer that msclr/context.cs lacks.
using System;
using System.Runtime.InteropServices;

namespace Steam
{
    public struct SteamClientState
    {
        public bool _isOnline;
        public bool _isRunning;
    }

    public struct SteamStatusChangedArgs
    {
        public SteamClientState _prevState;
        public SteamClientState _currState;
    }

    public struct DownloadProgress
    {
        public ulong Done;
        public ulong Total;
    }

    public struct SteamAPIContext
    {
    }

    public struct ISteamApps
    {
    }

    public struct ServerFavoritesService
    {
    }

    namespace Query
    {
    }
}

namespace StatisticsLib
{
    public struct IStatisticsIdManager
    {
    }
}

namespace SteamLayer.Callback
{
}

namespace msclr.interop
{
    internal partial class NativeCharBuffer
    {
        // The buffer is unmanaged memory, freed as UnicodeStringMarshaler frees its own.
        protected virtual unsafe void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (_ptr != null) Marshal.FreeHGlobal((IntPtr)_ptr);
            _ptr = null;
        }
    }
}
