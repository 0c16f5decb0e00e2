/*
 * Managed wrapper for a workshop details client. It exposes one event for received item details
 * and one for failed queries, and it owns two native adapter holders, one per signal. Each raise
 * method invokes its event only when subscribers are attached. Disposing releases both holders.
 */
using System;
using System.Linq;


using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace SteamLayerWrap
{
    public class UGCDetailClientWrap : IDisposable
    {
        public virtual event EventHandler<UGCDetailsArgs> DetailsReceived;
        protected virtual void raise_DetailsReceived(object sender, UGCDetailsArgs value) => DetailsReceived?.Invoke(sender, value);

        public virtual event EventHandler<QueryFailedEventArgs> DetailsFailed;
        protected virtual void raise_DetailsFailed(object sender, QueryFailedEventArgs value) => DetailsFailed?.Invoke(sender, value);

        readonly UtilsCLI.NativeAutoPtrGb _detailsAdapter;
        readonly UtilsCLI.NativeAutoPtrGc _detailsFailed;

        unsafe Steam.UGCDetailsClient* _detailsClient;

        public void Poll()
        {
        }

        /// <summary>
        /// Shape of the native details signal: the sending client plus a releaser object wrapping
        /// the native file list.
        /// </summary>
        private unsafe delegate void DetailsSignalDelegate(Steam.UGCDetailsClient* sender, NativeGenericReleaser* nativeFilesList);
        /// <summary>
        /// Shape of the native failure signal, which passes only the sender and a handle for the
        /// request identity.
        /// </summary>
        private unsafe delegate void EmptySignalDelegate(Steam.UGCDetailsClient* sender, NativeHandleStruct* requestIdentity);

        #region IDisposable Members
#pragma warning disable 0693
        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool _Disposing)
        {
            if (_Disposing)
            {
                // The failure adapter is released first. Releasing the details adapter in finally
                // means it is still disposed if the first Dispose throws, and that exception then
                // propagates afterward.
                try
                {
                    _detailsFailed.Dispose();
                }
                finally
                {
                    _detailsAdapter.Dispose();
                }
            }
        }
#pragma warning restore 0693

        public void Dispose()
        {
            Dispose(true);
            // Take yourself off the Finalization queue 
            // to prevent finalization code for this object
            // from executing a second time.
            GC.SuppressFinalize(this);
        }
        #endregion
    };
};
