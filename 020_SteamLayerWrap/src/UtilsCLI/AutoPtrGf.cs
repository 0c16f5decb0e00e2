/*
 * Holds one native pointer to gf. The constructor stores it without checks, and op_MemberSelection
 * and op_PointerDereference return it, throwing NullReferenceException with an auto_ptr message
 * when it is null.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace UtilsCLI
{
    public partial class AutoPtrGf :
      IDisposable
    {
        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            // An explicit Dispose calls dyi; a call with disposing false goes to dyj instead.
            if (disposing)
                this.dyi();
            else
                this.dyj();
        }

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize((object)this);
        }

        public unsafe AutoPtrGf(gf* p)
        {
            this.p_ = p;
        }

        [SpecialName]
        public static unsafe gf* op_PointerDereference(AutoPtrGf ap)
        {
            gf* d = ap.p_;
            if (d == null)
                throw new NullReferenceException("msclr::auto_ptr<>");
            return d;
        }

        [SpecialName]
        public unsafe gf* op_MemberSelection()
        {
          // Goes through the static dereference so both accessors share one null check.
          return AutoPtrGf.op_PointerDereference(this);
        }

        private unsafe gf* p_;
    }
}
