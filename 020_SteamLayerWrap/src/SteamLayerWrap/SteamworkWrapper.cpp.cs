/*
 * Managed wrapper that exposes a Steam status-change event and owns a native adapter through a
 * pointer-holder object. Disposing this wrapper releases the holder.
 */
using System;


using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace SteamLayerWrap
{
    public class SteamStatusCheckerWrap : IDisposable
    {
        public virtual event EventHandler<SteamStatusChangedArgs> StatusChanged;

        /// <summary>
        /// Raises StatusChanged for the current subscribers, and the null-conditional call does
        /// nothing when none are attached. It is virtual, so a subclass can intercept every
        /// notification.
        /// </summary>
        protected virtual void raise_StatusChanged(object sender, SteamStatusChangedArgs value) => StatusChanged?.Invoke(sender, value);

        readonly UtilsCLI.NativeAutoPtrGa _statusChangedAdapter;

        unsafe Steam.ISteamStatusChecker* _native;

        private delegate void StatusChangedSignalDelegate(Steam.SteamStatusChangedArgs args);

        public void Poll()
        {
        }

        #region IDisposable Members
        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool _Disposing)
        {
            // Only a call with true releases the adapter holder. A false argument leaves
            // everything in place.
            if (_Disposing)
            {
                _statusChangedAdapter.Dispose();
            }
        }

        public void Dispose()
        {
            Dispose(true);

            GC.SuppressFinalize(this);
        }
        #endregion
    };
};
