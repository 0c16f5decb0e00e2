/*
 * Read-only snapshot of the Steam client's online and running flags, copied from a native state
 * struct at construction, so later changes to that struct are not reflected.
 */
using System.Runtime.InteropServices;

namespace SteamLayerWrap
{
    public class SteamClientState
    {
        bool _isOnline;
        bool _isRunning;

        public unsafe SteamClientState(Steam.SteamClientState* nativeState)
        {
            _isOnline = nativeState->_isOnline;
            _isRunning = nativeState->_isRunning;
        }

        public virtual bool IsOnline { [return: MarshalAs(UnmanagedType.U1)] get { return _isOnline; } }

        public virtual bool IsRunning { [return: MarshalAs(UnmanagedType.U1)] get { return _isRunning; } }
    }
}
