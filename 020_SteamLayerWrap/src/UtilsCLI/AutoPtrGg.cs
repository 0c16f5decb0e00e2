/*
 * Holds one native pointer to gg. The constructor stores it without checks, and op_MemberSelection
 * and op_PointerDereference return it, throwing NullReferenceException with an auto_ptr message
 * when it is null.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace UtilsCLI
{
    public partial class AutoPtrGg :
      IDisposable
    {
        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            // An explicit Dispose calls dyn; a call with disposing false goes to dyo instead.
            if (disposing)
                this.dyn();
            else
                this.dyo();
        }

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize((object)this);
        }

        public unsafe AutoPtrGg(gg* p)
        {
            this.p_ = p;
        }

        [SpecialName]
        public static unsafe gg* op_PointerDereference(AutoPtrGg ap)
        {
            gg* d = ap.p_;
            if (d == null)
                throw new NullReferenceException("msclr::auto_ptr<>");
            return d;
        }

        [SpecialName]
        public unsafe gg* op_MemberSelection()
        {
          // Goes through the static dereference so both accessors share one null check.
          return AutoPtrGg.op_PointerDereference(this);
        }

        private unsafe gg* p_;
    }
}
