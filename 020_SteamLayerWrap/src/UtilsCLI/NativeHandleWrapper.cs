/*
 * Owns a pointer to native handle data that starts out null. Its disposal pattern picks between
 * two release routines, depending on whether Dispose is called explicitly or from finalization.
 */
namespace UtilsCLI
{
    using System;
    using System.Runtime.ExceptionServices;
    using System.Runtime.InteropServices;

    public partial class NativeHandleWrapper : IDisposable
    {
        private unsafe NativeHandleData* p_;

        public unsafe NativeHandleWrapper()
        {
            this.p_ = null;
            return;
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                this.Destroy();
            }
            else
            {
                this.Free();
            }
        }

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
            return;
        }
    }
}
