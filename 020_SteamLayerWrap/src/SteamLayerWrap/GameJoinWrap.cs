/*
 * Surfaces native game-join requests as the OnGameJoinRequested event, delivered through
 * raise_OnGameJoinRequested with a server and a password. IsInitialized only reports the
 * _isInitialized flag, and disposing releases the GameJoinRequestedAdapter.
 */
using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using UtilsCLI;

namespace SteamLayerWrap
{
    public class GameJoinWrap : IDisposable
    {
        public event EventHandler<GameJoinRequestedArgs> OnGameJoinRequested;

        readonly GameJoinRequestedAdapter _GameJoinRequestedHandlerAdapter;

        private bool _isInitialized;

        /// <summary>
        /// Native callback shape: a SteamLayer.Callback.GameJoin source plus a pointer to the
        /// eight-byte native args struct, not the managed args class of the same name.
        /// </summary>
        private unsafe delegate void GameJoinRequestedHandlerSignalDelegate(SteamLayer.Callback.GameJoin* gameJoin, SteamLayer.Callback.GameJoinRequestedArgs* args);

        protected void raise_OnGameJoinRequested(System.Object sender, GameJoinRequestedArgs e) {
            EventHandler<GameJoinRequestedArgs> handler = OnGameJoinRequested;
            if (handler != null)
            {
                handler(sender, e);
            }
        }

        public bool IsInitialized
        {
            get
            {
                return _isInitialized;
            }
        }

        public void Close()
        {
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                try
                {
                }
                finally
                {
                    // Released inside finally, and only when disposing is true.
                    _GameJoinRequestedHandlerAdapter.Dispose();
                }
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    };
}
