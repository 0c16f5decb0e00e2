/*
 * Exposes a native author-name service to managed code. RequestAuthorName forwards a user id to
 * Module1, but only once the native service reports itself initialized. raise_AuthorNameRetrieved
 * delivers the AuthorNameRetrieved event, carrying a user id and author name, to subscribers. The
 * _native pointer is read fresh on each call, and disposing releases the AuthorRetrievedAdapter.
 */
using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using UtilsCLI;

namespace SteamLayerWrap
{
    public class AuthorNameServiceEventArgs: EventArgs
    {
        public ulong UserId { get; set; }
        public string AuthorName { get; set; }
    }

    public class AuthorNameServiceWrap : IDisposable
    {
        public event EventHandler<AuthorNameServiceEventArgs> AuthorNameRetrieved;
        private unsafe Steam.AuthorNameService* _native;
        private readonly AuthorRetrievedAdapter _AuthorRetrievedHandlerAdapter;

        public unsafe bool IsInitialized
        {
            get
            {
                Steam.AuthorNameService* native = _native;
                // Any nonzero m_bInitialized counts as initialized.
                if (native->m_bInitialized == 0)
                {
                    return false;
                }

                return true;
            }
        }

        public unsafe void RequestAuthorName(ulong userId)
        {
            Steam.AuthorNameService* native = _native;
            // Checked before entering native code, so a request made before the service is ready
            // fails with InvalidOperationException instead of reaching Module1.
            if (native->m_bInitialized == 0)
            {
                throw new InvalidOperationException("Service is not initialized. SteamApi needs to be initialized first.");
            }

            Module1.RequestAuthorName(native, userId);
        }

        /// <summary>
        /// Native callback shape: the service pointer, the user id, and a NativeHandle holding the
        /// name.
        /// </summary>
        private unsafe delegate void AuthorRetrievedHandlerSignalDelegate(Steam.AuthorNameService* service, ulong userId, NativeHandle* authorName);

        protected void raise_AuthorNameRetrieved(System.Object sender, AuthorNameServiceEventArgs e)
        {
            // Copying the event into a local first means a handler removed on another thread
            // between the null check and the call can't leave a null delegate to invoke.
            EventHandler<AuthorNameServiceEventArgs> handler = AuthorNameRetrieved;
            if (handler != null)
            {
                handler(sender, e);
            }
        }

        public void ClearState()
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
                    // Released in finally so it still runs if the try body throws; Dispose(false)
                    // releases nothing here.
                    _AuthorRetrievedHandlerAdapter.Dispose();
                }
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
