/*
 * Owns a native tag through an AutoPointer and frees it only when Dispose() is called, which runs
 * Dispose(true) and then suppresses finalization.
 */
using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

using UtilsCLI;

namespace SteamLayerWrap
{
    public class SteamTagWrap : IDisposable
    {
        private readonly AutoPointer _nativeTag;

        public void Refresh()
        {
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            // Skipped when disposing is false, because _nativeTag may already be finalized by
            // then.
            if(disposing)
            {
                _nativeTag.Dispose();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
