/*
 * Six holders that each own one raw pointer to a native object. All six follow the same pattern
 * and differ only in the pointee type. They back the adapter fields of the wrappers: Fw, Fx and Fy
 * serve the download monitor's completion, failure and item-status adapters, Ga serves the status
 * checker, and Gb and Gc serve the details client. Dispose releases the native object, the
 * dereference operators hand out the raw pointer, and any access through a null pointer turns into
 * a managed NullReferenceException.
 */
using System;


using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace UtilsCLI
{
    public partial class NativeAutoPtrFw : IDisposable
    {
        /// <summary>
        /// Owned native pointer, set once by the constructor and read by the dereference operators.
        /// It may be null, in which case only dereferencing fails.
        /// </summary>
        private unsafe NativeFileHandle* p_;

        /// <summary>
        /// Takes the pointer as given with no null check. From then on this holder is responsible
        /// for releasing the object it points at.
        /// </summary>
        public unsafe NativeAutoPtrFw(NativeFileHandle* p)
        {
            p_ = p;
        }

        /// <summary>
        /// An explicit Dispose passes true and calls DestroyNative. A call with false calls
        /// FinalizeNative instead.
        /// </summary>
        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                DestroyNative();
            }
            else
            {
                FinalizeNative();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            // SuppressFinalize after cleanup keeps the runtime from running finalization for an
            // object that has already been released.
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Returns the owned pointer but throws NullReferenceException instead of handing out null.
        /// A missing native object thus fails as a managed exception at the access site rather than
        /// as a null-pointer access.
        /// </summary>
        [SpecialName]
        public static unsafe NativeFileHandle* op_PointerDereference(NativeAutoPtrFw ap)
        {
            NativeFileHandle* ptr = ap.p_;
            if (ptr == null)
                throw new NullReferenceException("msclr::auto_ptr<>");
            return ptr;
        }

        /// <summary>
        /// Member access on the holder goes through the same null check as dereference.
        /// </summary>
        [SpecialName]
        public unsafe NativeFileHandle* op_MemberSelection()
        {
            return op_PointerDereference(this);
        }
    }

    public partial class NativeAutoPtrFx : IDisposable
    {
        /// <summary>
        /// Same ownership pattern as NativeAutoPtrFw, here holding a native file query.
        /// </summary>
        private unsafe NativeFileQuery* p_;

        public unsafe NativeAutoPtrFx(NativeFileQuery* p)
        {
            p_ = p;
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            // Same split as above: true calls DestroyNative and false calls FinalizeNative.
            if (disposing)
            {
                DestroyNative();
            }
            else
            {
                FinalizeNative();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        [SpecialName]
        public static unsafe NativeFileQuery* op_PointerDereference(NativeAutoPtrFx ap)
        {
            // A holder built with null throws here on every access, not once.
            NativeFileQuery* ptr = ap.p_;
            if (ptr == null)
                throw new NullReferenceException("msclr::auto_ptr<>");
            return ptr;
        }

        [SpecialName]
        public unsafe NativeFileQuery* op_MemberSelection()
        {
            return op_PointerDereference(this);
        }
    }

    public partial class NativeAutoPtrFy : IDisposable
    {
        /// <summary>
        /// Holds a native item handle, the pointer type behind the monitor's item-status adapter.
        /// </summary>
        private unsafe NativeItemHandle* p_;

        public unsafe NativeAutoPtrFy(NativeItemHandle* p)
        {
            p_ = p;
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                DestroyNative();
            }
            else
            {
                FinalizeNative();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        [SpecialName]
        public static unsafe NativeItemHandle* op_PointerDereference(NativeAutoPtrFy ap)
        {
            // Null check first, then the pointer is returned unchanged.
            NativeItemHandle* ptr = ap.p_;
            if (ptr == null)
                throw new NullReferenceException("msclr::auto_ptr<>");
            return ptr;
        }

        [SpecialName]
        public unsafe NativeItemHandle* op_MemberSelection()
        {
            return op_PointerDereference(this);
        }
    }

    public partial class NativeAutoPtrGa : IDisposable
    {
        /// <summary>
        /// Holds a native UGC handle, the pointer type used for the status checker's adapter.
        /// </summary>
        private unsafe NativeUgcHandle* p_;

        public unsafe NativeAutoPtrGa(NativeUgcHandle* p)
        {
            p_ = p;
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                DestroyNative();
            }
            else
            {
                FinalizeNative();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        [SpecialName]
        public static unsafe NativeUgcHandle* op_PointerDereference(NativeAutoPtrGa ap)
        {
            // Throws before any native access if the holder was created with null.
            NativeUgcHandle* ptr = ap.p_;
            if (ptr == null)
                throw new NullReferenceException("msclr::auto_ptr<>");
            return ptr;
        }

        [SpecialName]
        public unsafe NativeUgcHandle* op_MemberSelection()
        {
            return op_PointerDereference(this);
        }
    }

    public partial class NativeAutoPtrGb : IDisposable
    {
        /// <summary>
        /// Holds a native details handle, the pointer type for the details client's
        /// received-details adapter.
        /// </summary>
        private unsafe NativeDetailsHandle* p_;

        public unsafe NativeAutoPtrGb(NativeDetailsHandle* p)
        {
            p_ = p;
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                DestroyNative();
            }
            else
            {
                FinalizeNative();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        [SpecialName]
        public static unsafe NativeDetailsHandle* op_PointerDereference(NativeAutoPtrGb ap)
        {
            // Same null guard as the other holders, so callers never receive a null pointer from
            // this operator.
            NativeDetailsHandle* ptr = ap.p_;
            if (ptr == null)
                throw new NullReferenceException("msclr::auto_ptr<>");
            return ptr;
        }

        [SpecialName]
        public unsafe NativeDetailsHandle* op_MemberSelection()
        {
            return op_PointerDereference(this);
        }
    }

    public partial class NativeAutoPtrGc : IDisposable
    {
        /// <summary>
        /// Holds a native query handle, the pointer type for the details client's failure adapter.
        /// </summary>
        private unsafe NativeQueryHandle* p_;

        public unsafe NativeAutoPtrGc(NativeQueryHandle* p)
        {
            p_ = p;
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                DestroyNative();
            }
            else
            {
                FinalizeNative();
            }
        }

        public void Dispose()
        {
            // Dispose(true) releases the native query, and suppressing finalization keeps it from
            // being processed a second time.
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        [SpecialName]
        public static unsafe NativeQueryHandle* op_PointerDereference(NativeAutoPtrGc ap)
        {
            // As with every holder here, a null pointer becomes a managed NullReferenceException
            // at this point.
            NativeQueryHandle* ptr = ap.p_;
            if (ptr == null)
                throw new NullReferenceException("msclr::auto_ptr<>");
            return ptr;
        }

        [SpecialName]
        public unsafe NativeQueryHandle* op_MemberSelection()
        {
            return op_PointerDereference(this);
        }
    }
}
