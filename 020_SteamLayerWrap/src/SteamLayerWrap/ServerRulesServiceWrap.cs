/*
 * Wraps a native server rules service pointer. RequestServerRules and CancelRequest forward to
 * Module1.dmh and Module1.dmi, and each returns early when the pointer is null instead of
 * throwing. Two private handlers take native callback arguments and raise RefreshComplete or
 * ServerRulesFailedToRespond with this wrapper as sender; no IP or query port is taken from the
 * callback, so the failure event's IP and QueryPort stay 0. Subscription uses the same
 * synchronized add and remove, raising copies the delegate to a local first, and Dispose(true)
 * disposes both handler adapters.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using UtilsCLI;

namespace SteamLayerWrap
{
    public class ServerRulesServiceWrap :
      IDisposable
    {
        private EventHandler<ServerRulesRefreshCompletedEventArgs> _refreshComplete;
        private EventHandler<ServerRulesFailedToRespondEventArgs> _serverRulesFailedToRespond;
        /// <summary>
        /// May be null; the request and cancel methods test it before every native call.
        /// </summary>
        private unsafe Steam.ServerRulesService* _serverRulesService;
        private readonly AutoPtrGg _RefreshCompleteHandlerAdapter;
        private readonly AutoPtrGh _ServerRulesFailedToRespondHandlerAdapter;

        public virtual event EventHandler<ServerRulesRefreshCompletedEventArgs> RefreshComplete
        {
            // Synchronized locks on this instance so concurrent subscribers are not lost when the
            // combined delegate is rebuilt.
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
            // The local copy keeps the null check and the call on the same delegate if another
            // thread unsubscribes in between.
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

        public unsafe int RequestServerRules(int ip, int queryPort)
        {
            // Reads the field once so the null check and the native call use the same pointer.
            Steam.ServerRulesService* serverRulesService = this._serverRulesService;
            if (serverRulesService != null)
                return (int)(uint)Module1.dmh(serverRulesService, ip, queryPort);
            else
                return -1;
        }

        public unsafe void CancelRequest()
        {
            Steam.ServerRulesService* serverRulesService = this._serverRulesService;
            // With no native service attached, cancelling is a silent no-op.
            if (serverRulesService == null)
                return;
            Module1.dmi(serverRulesService);
        }

        /// <summary>
        /// The service argument is not read, so the event carries only the wrapped server data.
        /// </summary>
        private unsafe void OnRefreshCompleteHandler(Steam.ServerRulesService* service, Steam.ServerProtocol.ServerData* serverData)
        {
            ServerRulesRefreshCompletedEventArgs e = new ServerRulesRefreshCompletedEventArgs();
            e.ServerData = new ServerDataWrap(serverData);
            this.raise_RefreshComplete((object)this, e);
        }

        private unsafe void OnServerRulesFailedToRespondHandler(Steam.ServerRulesService* service)
        {
            // The event args are left as constructed, so IP and QueryPort read 0.
            ServerRulesFailedToRespondEventArgs e = new ServerRulesFailedToRespondEventArgs();
            this.raise_ServerRulesFailedToRespond((object)this, e);
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            // With disposing false nothing is released.
            if (disposing)
            {
                // finally keeps the refresh adapter's disposal running if disposing the failure
                // adapter throws.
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
            GC.SuppressFinalize((object)this);
        }

        private unsafe delegate void RefreshCompleteHandlerSignalDelegate(Steam.ServerRulesService* service, Steam.ServerProtocol.ServerData* serverData);

        private unsafe delegate void ServerRulesFailedToRespondHandlerSignalDelegate(Steam.ServerRulesService* service);
    }
}
