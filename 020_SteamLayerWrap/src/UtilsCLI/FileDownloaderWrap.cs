/*
 * Defines three disposable managed holders, for download-event, download-progress and copy-event
 * native adapters, each owning one native pointer set at construction. op_PointerDereference and
 * op_MemberSelection hand that pointer out, but throw NullReferenceException with the text
 * "msclr::auto_ptr<>" when it is null. Dispose(true) runs ReleaseManaged and suppresses
 * finalization, while Dispose(false) runs ReleaseUnmanaged.
 */
using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace UtilsCLI
{
    public partial class DownloadEventAdapter : IDisposable
    {
        /// <summary>
        /// Owned native adapter. Null means nothing is held, and the dereference helpers reject
        /// that case.
        /// </summary>
        private unsafe NativeDownloadEventAdapter* p_;

        /// <summary>
        /// Stores the pointer as given, with no null check; a null pointer only fails later, on
        /// dereference.
        /// </summary>
        public unsafe DownloadEventAdapter(NativeDownloadEventAdapter* p)
        {
            p_ = p;
        }

        /// <summary>
        /// Static, so the holder is passed in as an argument; op_MemberSelection routes through it,
        /// so both share the same null check.
        /// </summary>
        public static unsafe NativeDownloadEventAdapter* op_PointerDereference(DownloadEventAdapter ap)
        {
            NativeDownloadEventAdapter* ptr = ap.p_;
            if (ptr == null)
            {
                throw new NullReferenceException("msclr::auto_ptr<>");
            }
            return ptr;
        }

        public unsafe NativeDownloadEventAdapter* op_MemberSelection()
        {
            return op_PointerDereference(this);
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            // An explicit Dispose goes through ReleaseManaged and the finalizer path through
            // ReleaseUnmanaged; a single call runs only one of the two branches.
            if (disposing)
            {
                ReleaseManaged();
            }
            else
            {
                ReleaseUnmanaged();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            // After an explicit dispose, the finalizer is skipped, so the release doesn't run a
            // second time on that path.
            GC.SuppressFinalize(this);
        }
    }

    public partial class DownloadProgressAdapter : IDisposable
    {
        /// <summary>
        /// Same ownership and null rules as DownloadEventAdapter, here for a progress adapter.
        /// </summary>
        private unsafe NativeDownloadProgressAdapter* p_;

        public unsafe DownloadProgressAdapter(NativeDownloadProgressAdapter* p)
        {
            p_ = p;
        }

        public static unsafe NativeDownloadProgressAdapter* op_PointerDereference(DownloadProgressAdapter ap)
        {
            NativeDownloadProgressAdapter* ptr = ap.p_;
            if (ptr == null)
            {
                throw new NullReferenceException("msclr::auto_ptr<>");
            }
            return ptr;
        }

        public unsafe NativeDownloadProgressAdapter* op_MemberSelection()
        {
            return op_PointerDereference(this);
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                ReleaseManaged();
            }
            else
            {
                ReleaseUnmanaged();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }

    public partial class CopyEventAdapter : IDisposable
    {
        /// <summary>
        /// Same pattern again, for the copy-event adapter held twice by FileDownloaderWrap for copy
        /// completion and failure.
        /// </summary>
        private unsafe NativeCopyEventAdapter* p_;

        public unsafe CopyEventAdapter(NativeCopyEventAdapter* p)
        {
            p_ = p;
        }

        public static unsafe NativeCopyEventAdapter* op_PointerDereference(CopyEventAdapter ap)
        {
            NativeCopyEventAdapter* ptr = ap.p_;
            if (ptr == null)
            {
                throw new NullReferenceException("msclr::auto_ptr<>");
            }
            return ptr;
        }

        public unsafe NativeCopyEventAdapter* op_MemberSelection()
        {
            return op_PointerDereference(this);
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                ReleaseManaged();
            }
            else
            {
                ReleaseUnmanaged();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
