/*
 * Exposes a managed .NET event for a DLC-installed signal: OnDlcInstalledHandler receives a native
 * DlcInstalled pointer and an unsigned id, ignores the pointer and raises OnDlcInstalled with the
 * wrapper as sender. Disposing the wrapper disposes the handler adapter it holds.
 */
using System;
using System.Runtime;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using Steam;
using Steam.Callback;
using UtilsCLI;
using ManagedIProxy = Utils.IProxy;

namespace SteamLayerWrap {
  public class DlcInstalledWrap : IDisposable {

    #region Nested type: DlcInstalledHandlerSignalDelegate

    /// <summary>
    /// Same parameter list as OnDlcInstalledHandler, so that method can be bound to this delegate
    /// type.
    /// </summary>
    unsafe delegate void DlcInstalledHandlerSignalDelegate(DlcInstalled* A_0, uint A_1);

    #endregion

    readonly DlcInstalledHandlerAdapter _DlcInstalledHandlerAdapter;

    bool _isInitialized;

    /// <summary>
    /// Synchronized makes subscribing and unsubscribing lock the instance.
    /// </summary>
    [method: System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
    public event EventHandler<uint> OnDlcInstalled;

    protected void raise_OnDlcInstalled(object value0, uint value1) {
      // Reading into a local first keeps a handler removed on another thread between the null
      // check and the call from turning into a null invocation.
      EventHandler<uint> onDlcInstalled = this.OnDlcInstalled;
      if (onDlcInstalled != null)
        onDlcInstalled(value0, value1);
    }

    public bool IsInitialized {
      [return: MarshalAs(UnmanagedType.U1)]
      get { return _isInitialized; }
    }

    #region Event Handling Methods

    unsafe void OnDlcInstalledHandler(DlcInstalled* A_0, uint A_1) {
      EventHandler<uint> dlcInstalled = this.OnDlcInstalled;
      if (dlcInstalled != null) dlcInstalled(this, A_1);
    }

    #endregion

    #region IDisposable Members

    public void Cleanup() {
    }

    [HandleProcessCorruptedStateExceptions]
    protected virtual void Dispose([MarshalAs(UnmanagedType.U1)]bool A_0) {
      if (A_0) {
        try {
        }
        finally {
          // Inside finally, so the adapter is released even if the try body is interrupted.
          _DlcInstalledHandlerAdapter.Dispose();
        }
      }
    }

    public void Dispose() {
      Dispose(true);
      GC.SuppressFinalize(this);
      // Keeps the instance reachable until Dispose(true) has returned.
      GC.KeepAlive(this);
    }

    #endregion

  }
}
