/*
 * Wraps a native server rules manager pointer for managed callers. RequestServerRules forwards an
 * IP and query port to Module1.dme, and IsInitialized and AvailableServiceCount read their values
 * through Module1.dmg and Module1.dmf. Two private handlers take native callback arguments, unpack
 * the request id into an IP and a query port, and raise RefreshComplete or
 * ServerRulesFailedToRespond with this wrapper as sender. Adding and removing subscribers is
 * synchronized on the instance, and raising copies the delegate field to a local first.
 * Dispose(true) disposes the two handler adapters.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using UtilsCLI;

namespace SteamLayerWrap
{
    public class ServerRulesManagerWrap :
      IDisposable
    {
        /// <summary>
        /// Multicast delegate behind RefreshComplete; it is null while nobody is subscribed, which
        /// raise_RefreshComplete checks before invoking.
        /// </summary>
        private EventHandler<ServerRulesRefreshCompletedEventArgs> _refreshComplete;
        private EventHandler<ServerRulesFailedToRespondEventArgs> _serverRulesFailedToRespond;
        /// <summary>
        /// Native manager passed to each Module1 call in this class.
        /// </summary>
        private unsafe Steam.ServerRulesManager* _nativeMgr;
        /// <summary>
        /// Adapter objects disposed together in Dispose(bool).
        /// </summary>
        private readonly AutoPtrGe _RefreshCompleteHandlerAdapter;
        private readonly AutoPtrGf _ServerRulesFailedToRespondHandlerAdapter;

        public virtual event EventHandler<ServerRulesRefreshCompletedEventArgs> RefreshComplete
        {
            // Synchronized locks on this instance, so concurrent add and remove calls cannot lose
            // a subscriber while the combined delegate is rebuilt and written back.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this._refreshComplete = (EventHandler<ServerRulesRefreshCompletedEventArgs>)Delegate.Combine((Delegate)this._refreshComplete, (Delegate)value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this._refreshComplete = (EventHandler<ServerRulesRefreshCompletedEventArgs>)Delegate.Remove((Delegate)this._refreshComplete, (Delegate)value);
            }
        }

        [SpecialName]
        protected virtual void raise_RefreshComplete(object value0, ServerRulesRefreshCompletedEventArgs value1)
        {
            // Copying to a local keeps the null check and the call on the same delegate even if a
            // handler is removed on another thread in between.
            EventHandler<ServerRulesRefreshCompletedEventArgs> handler = this._refreshComplete;
            if (handler == null)
                return;
            handler(value0, value1);
        }

        public virtual event EventHandler<ServerRulesFailedToRespondEventArgs> ServerRulesFailedToRespond
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this._serverRulesFailedToRespond = (EventHandler<ServerRulesFailedToRespondEventArgs>)Delegate.Combine((Delegate)this._serverRulesFailedToRespond, (Delegate)value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this._serverRulesFailedToRespond = (EventHandler<ServerRulesFailedToRespondEventArgs>)Delegate.Remove((Delegate)this._serverRulesFailedToRespond, (Delegate)value);
            }
        }

        [SpecialName]
        protected virtual void raise_ServerRulesFailedToRespond(object value0, ServerRulesFailedToRespondEventArgs value1)
        {
            EventHandler<ServerRulesFailedToRespondEventArgs> handler = this._serverRulesFailedToRespond;
            if (handler == null)
                return;
            handler(value0, value1);
        }

        public unsafe void RequestServerRules(int ip, int queryPort)
        {
            // A zero result from Module1.dme is turned into an exception; any nonzero value is
            // discarded, so the method returns nothing on success.
            int num = (int)Module1.dme(this._nativeMgr, ip, queryPort);
            if (num == 0)
                throw new InvalidOperationException("SteamSDK not initialized or no pool free");
        }

        public unsafe bool IsInitialized
        {
            // U1 marshals the bool as a single byte.
            [return: MarshalAs(UnmanagedType.U1)] get
            {
                return Module1.dmg(this._nativeMgr);
            }
        }

        public unsafe int AvailableServiceCount
        {
            get
            {
                return Module1.dmf(this._nativeMgr);
            }
        }

        private void CheckReturnValue(Steam.ERequestCreationResult result)
        {
            if (result == Steam.ERequestCreationResult.k_ERequestCreationResultNotInitialized)
                throw new InvalidOperationException("SteamSDK not initialized or no pool free");
        }

        /// <summary>
        /// Builds event data from the native callback arguments; manager is not read, and the
        /// sender passed on is this wrapper, not the native pointer.
        /// </summary>
        private unsafe void OnRefreshCompleteHandler(Steam.ServerRulesManager* manager, Steam.RulesRequestId* requestId, Steam.ServerProtocol.ServerData* serverData)
        {
            ServerRulesRefreshCompletedEventArgs e = new ServerRulesRefreshCompletedEventArgs();
            e.ServerData = new ServerDataWrap(serverData);
            // The request id is read as two consecutive 32-bit ints, the first as IP and the
            // second as query port; e.g. a first int of 167772161 and a second of 27015 give IP
            // 167772161 and QueryPort 27015.
            e.IP = *(int*)requestId;
            // The addition is done on IntPtr, so 4 counts bytes and skips exactly the first int
            // rather than a whole RulesRequestId.
            e.QueryPort = *(int*)((IntPtr)requestId + 4);
            this.raise_RefreshComplete((object)this, e);
        }

        /// <summary>
        /// Same unpacking of the request id as the refresh handler, with no server data attached.
        /// </summary>
        private unsafe void OnServerRulesFailedToRespondHandler(Steam.ServerRulesManager* manager, Steam.RulesRequestId* requestId)
        {
            ServerRulesFailedToRespondEventArgs e = new ServerRulesFailedToRespondEventArgs();
            e.IP = *(int*)requestId;
            e.QueryPort = *(int*)((IntPtr)requestId + 4);
            this.raise_ServerRulesFailedToRespond((object)this, e);
        }

        /// <summary>
        /// The attribute allows corrupted-state exceptions raised during disposal to be handled
        /// within this method.
        /// </summary>
        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            // Only an explicit Dispose touches the adapters; with disposing false nothing happens.
            if (disposing)
            {
                // try/finally makes sure the refresh adapter is disposed even if disposing the
                // failure adapter throws.
                try
                {
                    ((IDisposable)this._ServerRulesFailedToRespondHandlerAdapter).Dispose();
                }
                finally
                {
                    ((IDisposable)this._RefreshCompleteHandlerAdapter).Dispose();
                }
            }
        }

        public void Dispose()
        {
            this.Dispose(true);
            // Tells the runtime not to run a finalizer for this object once cleanup has run.
            GC.SuppressFinalize((object)this);
        }

        /// <summary>
        /// Signatures matching the two private handler methods above.
        /// </summary>
        private unsafe delegate void RefreshCompleteHandlerSignalDelegate(Steam.ServerRulesManager* manager, Steam.RulesRequestId* requestId, Steam.ServerProtocol.ServerData* serverData);

        private unsafe delegate void ServerRulesFailedToRespondHandlerSignalDelegate(Steam.ServerRulesManager* manager, Steam.RulesRequestId* requestId);
    }
}
