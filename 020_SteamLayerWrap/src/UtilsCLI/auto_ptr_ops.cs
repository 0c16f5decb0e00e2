/*
 * Holds disposable owners for native pointers: author-retrieved and game-join-requested adapters,
 * plus a SteamFileInfo record. Each stores one pointer and returns it through
 * op_PointerDereference or op_MemberSelection, which throw NullReferenceException when it is null.
 * On Dispose(true) each calls ReleaseManaged, and otherwise ReleaseUnmanaged. SteamFileInfoHandle
 * adds a parameterless constructor that starts empty, op_LogicalNot to test for emptiness without
 * throwing, and GetPointer, which returns the pointer unchecked.
 */
using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace UtilsCLI
{
    public partial class AuthorRetrievedAdapter : IDisposable
    {
        private unsafe NativeAuthorRetrievedAdapter* p_;

        public unsafe AuthorRetrievedAdapter(NativeAuthorRetrievedAdapter* p)
        {
            p_ = p;
        }

        /// <summary>
        /// Throws instead of returning null, so callers can use the result directly without their
        /// own check.
        /// </summary>
        public static unsafe NativeAuthorRetrievedAdapter* op_PointerDereference(AuthorRetrievedAdapter ap)
        {
            NativeAuthorRetrievedAdapter* ptr = ap.p_;
            if (ptr == null)
            {
                throw new NullReferenceException("msclr::auto_ptr<>");
            }
            return ptr;
        }

        public unsafe NativeAuthorRetrievedAdapter* op_MemberSelection()
        {
            return op_PointerDereference(this);
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            // An explicit Dispose takes the managed path, and a call with false takes the
            // unmanaged path.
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

    public partial class GameJoinRequestedAdapter : IDisposable
    {
        /// <summary>
        /// Same null-checking ownership pattern as AuthorRetrievedAdapter, here for the
        /// game-join-requested native adapter.
        /// </summary>
        private unsafe NativeGameJoinRequestedAdapter* p_;

        public unsafe GameJoinRequestedAdapter(NativeGameJoinRequestedAdapter* p)
        {
            p_ = p;
        }

        public static unsafe NativeGameJoinRequestedAdapter* op_PointerDereference(GameJoinRequestedAdapter ap)
        {
            NativeGameJoinRequestedAdapter* ptr = ap.p_;
            if (ptr == null)
            {
                throw new NullReferenceException("msclr::auto_ptr<>");
            }
            return ptr;
        }

        public unsafe NativeGameJoinRequestedAdapter* op_MemberSelection()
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

    public partial class SteamFileInfoHandle : IDisposable
    {
        private unsafe SteamFileInfo* p_;

        /// <summary>
        /// No null check here, so this can return null; call op_LogicalNot first, or use
        /// op_PointerDereference to get an exception instead.
        /// </summary>
        public unsafe SteamFileInfo* GetPointer()
        {
            return p_;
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

        public unsafe SteamFileInfoHandle(SteamFileInfo* p)
        {
            p_ = p;
        }

        /// <summary>
        /// Starts empty, so op_LogicalNot reports true and callers such as IsLegacyItem skip
        /// dereferencing.
        /// </summary>
        public unsafe SteamFileInfoHandle()
        {
            p_ = null;
        }

        public static unsafe SteamFileInfo* op_PointerDereference(SteamFileInfoHandle ap)
        {
            SteamFileInfo* ptr = ap.p_;
            if (ptr == null)
            {
                throw new NullReferenceException("msclr::auto_ptr<>");
            }
            return ptr;
        }

        public unsafe SteamFileInfo* op_MemberSelection()
        {
            return op_PointerDereference(this);
        }

        /// <summary>
        /// True when no record is held, which lets callers test for emptiness without catching
        /// NullReferenceException.
        /// </summary>
        public unsafe bool op_LogicalNot()
        {
            return p_ == null;
        }
    }
}
