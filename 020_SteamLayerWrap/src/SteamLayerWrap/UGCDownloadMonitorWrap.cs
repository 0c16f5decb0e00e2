/*
 * Managed download monitor that turns native workshop download signals into six .NET events:
 * started, complete, per-item complete, failed, progress and item status changed. Each signal has
 * its own adapter holder field. Handlers such as OnDownloadStarted wrap the native values into an
 * event-argument object and pass it to the matching raise method, which fires the event with this
 * monitor as sender. Disposing releases all six adapters.
 */
using System;
using System.Linq;


using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace SteamLayerWrap
{
    public class UGCDownloadMonitorWrap : IUGCDownloadMonitorWrap, IDisposable
    {
        public virtual event EventHandler<UGCDownloadStartedArgs> DownloadStarted;
        /// <summary>
        /// Each raise method invokes its event with whatever subscribers are attached, and the
        /// null-conditional call skips the event when there are none. Because they are virtual, a
        /// subclass can intercept any of the six events.
        /// </summary>
        protected virtual void raise_DownloadStarted(object sender, UGCDownloadStartedArgs value) => DownloadStarted?.Invoke(sender, value);

        public virtual event EventHandler<UGCDownloadCompleteArgsWrap> DownloadComplete;
        protected virtual void raise_DownloadComplete(object sender, UGCDownloadCompleteArgsWrap value) => DownloadComplete?.Invoke(sender, value);

        public virtual event EventHandler<UGCDownloadItemCompleteArgs> DownloadItemComplete;
        protected virtual void raise_DownloadItemComplete(object sender, UGCDownloadItemCompleteArgs value) => DownloadItemComplete?.Invoke(sender, value);        

        public virtual event EventHandler<UGCDownloadFailedArgs> DownloadFailed;
        protected virtual void raise_DownloadFailed(object sender, UGCDownloadFailedArgs value) => DownloadFailed?.Invoke(sender, value);

        public virtual event EventHandler<UGCDownloadProgressArgs> DownloadProgressChanged;
        protected virtual void raise_DownloadProgressChanged(object sender, UGCDownloadProgressArgs value) => DownloadProgressChanged?.Invoke(sender, value);

        public virtual event EventHandler<UGCItemStatusChangedEventArgs> ItemStatusChanged;
        protected virtual void raise_ItemStatusChanged(object sender, UGCItemStatusChangedEventArgs value) => ItemStatusChanged?.Invoke(sender, value);

        private unsafe Steam.IUGCDownloadMonitor* _native;

        /// <summary>
        /// Shares its holder type with the per-item-complete adapter. Per the delegates below, both
        /// signals carry only an item ID.
        /// </summary>
        private readonly UtilsCLI.NativeCreateCompleteHandle _DownloadStartedAdapter;

        private void OnDownloadStarted(UInt64 id)
        {
            var args = new UGCDownloadStartedArgs(id);
            raise_DownloadStarted(this, args);
        }

        private readonly UtilsCLI.NativeAutoPtrFw _DownloadCompleteAdapter;

        /// <summary>
        /// The native pointer goes straight to the UGCDownloadCompleteArgsWrap constructor, so
        /// subscribers see only the managed wrapper.
        /// </summary>
        private unsafe void OnDownloadComplete(Steam.Query.UGCDownloadCompleteArgs* args)
        {
            var wrapArg = new UGCDownloadCompleteArgsWrap(args);
            raise_DownloadComplete(this, wrapArg);
        }

        private readonly UtilsCLI.NativeCreateCompleteHandle _DownloadItemCompleteAdapter;

        private void OnDownloadItemComplete(ulong id)
        {
            var args = new UGCDownloadItemCompleteArgs(id);
            raise_DownloadItemComplete(this, args);
        }

        private readonly UtilsCLI.NativeProgressHandle _DownloadProgressChangedAdapter;

        private readonly UtilsCLI.NativeAutoPtrFx _DownloadFailedAdapter;
        private readonly UtilsCLI.NativeAutoPtrFy _ItemStatusChangedAdapter;

        /// <summary>
        /// Builds one state wrapper from each native pointer. The previous and current states keep
        /// their order in the event arguments, so subscribers can compare them.
        /// </summary>
        private unsafe void OnItemStatusChanged(ulong id, Steam.Query.UGCItemState* prev, Steam.Query.UGCItemState* curr)
        {
            var args = new UGCItemStatusChangedEventArgs(id, new UGCItemStateWrap(prev), new UGCItemStateWrap(curr));
            raise_ItemStatusChanged(this, args);
        }

        public void Poll()
        {
        }

        /// <summary>
        /// Delegate shapes matching the native signals. The pointer-taking ones are declared
        /// unsafe, while the ID-only and progress signals pass plain values.
        /// </summary>
        private unsafe delegate void DownloadCompleteSignalDelegate(Steam.Query.UGCDownloadCompleteArgs* args);
        private unsafe delegate void DownloadFailedSignalDelegate(ulong id, NativeHandleStruct* result);
        private delegate void DownloadItemCompleteSignalDelegate(ulong id);
        private delegate void DownloadProgressChangedSignalDelegate(ulong id, Steam.DownloadProgress progress);
        private delegate void DownloadStartedSignalDelegate(ulong id);
        private unsafe delegate void ItemStatusChangedSignalDelegate(ulong id, Steam.Query.UGCItemState* prev, Steam.Query.UGCItemState* curr);

        #region IDisposable Members
#pragma warning disable 0693
        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool _Disposing)
        {
            // With false nothing is released, so the adapters are freed only through an explicit
            // Dispose call.
            if (_Disposing)
            {
                // Adapters are released in reverse declaration order, ItemStatusChanged first and
                // DownloadStarted last. Each later release sits in a finally block, so it still
                // runs when an earlier Dispose throws. If several throw, the exception thrown last
                // replaces the earlier ones.
                try
                {
                    _ItemStatusChangedAdapter.Dispose();
                }
                finally
                {
                    try
                    {
                        _DownloadFailedAdapter.Dispose();
                    }
                    finally
                    {
                        try
                        {
                            _DownloadProgressChangedAdapter.Dispose();
                        }
                        finally
                        {
                            try
                            {
                                _DownloadItemCompleteAdapter.Dispose();
                            }
                            finally
                            {
                                try
                                {
                                    _DownloadCompleteAdapter.Dispose();
                                }
                                finally
                                {
                                    _DownloadStartedAdapter.Dispose();
                                }
                            }
                        }
                    }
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
