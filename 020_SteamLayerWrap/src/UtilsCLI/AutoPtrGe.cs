/*
 * Holds one native pointer to ge. The constructor stores it without checks, and op_MemberSelection
 * and op_PointerDereference return it, throwing NullReferenceException with an auto_ptr message
 * when it is null.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace UtilsCLI
{
    public partial class AutoPtrGe :
      IDisposable
    {
        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            // An explicit Dispose calls dyg; a call with disposing false goes to dyh instead.
            if (disposing)
                this.dyg();
            else
                this.dyh();
        }

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize((object)this);
        }

        public unsafe AutoPtrGe(ge* p)
        {
            this.p_ = p;
        }

        [SpecialName]
        public static unsafe ge* op_PointerDereference(AutoPtrGe ap)
        {
            ge* d = ap.p_;
            if (d == null)
                throw new NullReferenceException("msclr::auto_ptr<>");
            return d;
        }

        [SpecialName]
        public unsafe ge* op_MemberSelection()
        {
          // Goes through the static dereference so both accessors share one null check.
          return AutoPtrGe.op_PointerDereference(this);
        }

        private unsafe ge* p_;
    }
}
