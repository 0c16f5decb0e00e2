/*
 * Holds one native object pointer and hands it out through operator-style accessors that throw
 * NullReferenceException when the pointer is null. Dispose() runs DestroyManaged and suppresses
 * finalization, while the disposing-false path calls ReleaseNative instead.
 */
using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace UtilsCLI
{
    public unsafe partial class AutoPointer : IDisposable
    {
        private NativeObject* p_;

        public AutoPointer(NativeObject* p)
        {
            p_ = p;
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if(disposing)
            {
                this.DestroyManaged();
            }
            else
                this.ReleaseNative();
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Throws rather than returning null, so callers never get a null pointer from it.
        /// </summary>
        public static NativeObject* op_PointerDereference(AutoPointer ap) {  // return pointer to class object
            NativeObject* p = ap.p_;
            if (p == null)
                throw new NullReferenceException("msclr::auto_ptr<>");
            return (p);
        }

        /// <summary>
        /// Reuses the same null check as op_PointerDereference.
        /// </summary>
        public NativeObject* op_MemberSelection()
        {
            return op_PointerDereference(this);
        }
    }
}
