/*
 * Holds one native SteamAPI pointer. op_MemberSelection and op_PointerDereference return it or
 * throw NullReferenceException when it is null, and op_Implicit reports whether it is set. Dispose
 * routes to dzi on explicit disposal or to dzj otherwise.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;

namespace UtilsCLI
{
    public partial class SteamApiHandle :
      IDisposable
    {
        [SpecialName]
        public static unsafe Steam.SteamAPI* op_PointerDereference(SteamApiHandle ap)
        {
            Steam.SteamAPI* p = ap.p_;
            if (p == null)
                throw new NullReferenceException("msclr::auto_ptr<>");
            return p;
        }

        [SpecialName]
        public unsafe Steam.SteamAPI* op_MemberSelection()
        {
          // Goes through the static dereference so both accessors share one null check.
          return SteamApiHandle.op_PointerDereference(this);
        }

        [SpecialName]
        public unsafe string op_Implicit()
        {
            string result;
            // A non-null pointer yields _safe_true and null yields _safe_false; the result is a
            // string, not a bool.
            if (this.p_ != null)
                result = msclr._detail_class._safe_true;
            else
                result = msclr._detail_class._safe_false;
            return result;
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            // An explicit Dispose calls dzi; a call with disposing false goes to dzj instead.
            if (disposing)
                this.dzi();
            else
                this.dzj();
        }

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize((object)this);
        }

        public unsafe SteamApiHandle(Steam.SteamAPI* p)
        {
            // Stored as given; null is accepted here and only fails later on dereference.
            this.p_ = p;
        }

        private unsafe Steam.SteamAPI* p_;
    }
}
