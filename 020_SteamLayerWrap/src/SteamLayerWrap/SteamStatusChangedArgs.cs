/*
 * Event arguments pairing the client state before and after a Steam status change, each a snapshot
 * built from the state structs embedded in the native arguments.
 */
using System;


namespace SteamLayerWrap
{
    public class SteamStatusChangedArgs : EventArgs
    {
        public unsafe SteamStatusChangedArgs(Steam.SteamStatusChangedArgs* nativeArgs)
        {
            _prevState = new SteamClientState(&nativeArgs->_prevState);
            _currState = new SteamClientState(&nativeArgs->_currState);
        }

        SteamClientState _currState;
        public virtual SteamClientState CurrentState { get { return _currState; } }
        SteamClientState _prevState;
        public virtual SteamClientState PreviousState { get { return _prevState; } }
    }
}
