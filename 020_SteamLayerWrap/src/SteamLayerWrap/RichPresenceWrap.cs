/*
 * Holds a pointer to a native Steam API context and marks itself initialized once Init receives a
 * non-null one.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime;
using System.Runtime.ExceptionServices;
using Steam;

namespace SteamLayerWrap
{
    public unsafe class RichPresenceWrap
    {
        private bool _isInitialized;
        private SteamAPIContext* _ctx;

        public RichPresenceWrap() {
            this._isInitialized = false;
            this._ctx = null;
        }

        public void Init(SteamAPIContext* context) {
            // A null context throws ArgumentNullException before either field changes.
            if(context==null)
                throw new ArgumentNullException("context");

            this._ctx = context;
            this._isInitialized = true;
        }
    }
}
