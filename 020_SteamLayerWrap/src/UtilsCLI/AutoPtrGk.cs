/*
 * Holds one native pointer to gk. The constructor stores it without checks, and op_MemberSelection
 * and op_PointerDereference return it, throwing NullReferenceException with an auto_ptr message
 * when it is null.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace UtilsCLI
{
    public partial class AutoPtrGk :
      IDisposable
    {
        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            // An explicit Dispose calls dyy; a call with disposing false goes to dyz instead.
            if (disposing)
                this.dyy();
            else
                this.dyz();
        }

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize((object)this);
        }

        public unsafe AutoPtrGk(gk* p)
        {
            this.p_ = p;
        }

        [SpecialName]
        public static unsafe gk* op_PointerDereference(AutoPtrGk ap)
        {
            gk* d = ap.p_;
            if (d == null)
                throw new NullReferenceException("msclr::auto_ptr<>");
            return d;
        }

        [SpecialName]
        public unsafe gk* op_MemberSelection()
        {
          // Goes through the static dereference so both accessors share one null check.
          return AutoPtrGk.op_PointerDereference(this);
        }

        private unsafe gk* p_;
    }
}
