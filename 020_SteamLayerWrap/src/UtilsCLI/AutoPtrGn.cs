/*
 * Holds one native pointer to gn. The constructor stores it without checks, and op_MemberSelection
 * and op_PointerDereference return it, throwing NullReferenceException with an auto_ptr message
 * when it is null.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace UtilsCLI
{
    public partial class AutoPtrGn :
      IDisposable
    {
        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            // An explicit Dispose calls dze; a call with disposing false goes to dzf instead.
            if (disposing)
                this.dze();
            else
                this.dzf();
        }

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize((object)this);
        }

        public unsafe AutoPtrGn(gn* p)
        {
            this.p_ = p;
        }

        [SpecialName]
        public static unsafe gn* op_PointerDereference(AutoPtrGn ap)
        {
            gn* d = ap.p_;
            if (d == null)
                throw new NullReferenceException("msclr::auto_ptr<>");
            return d;
        }

        [SpecialName]
        public unsafe gn* op_MemberSelection()
        {
          // Goes through the static dereference so both accessors share one null check.
          return AutoPtrGn.op_PointerDereference(this);
        }

        private unsafe gn* p_;
    }
}
