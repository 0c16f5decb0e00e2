/*
 * Four owning handles, one per native callback object type, each holding a raw pointer that its
 * constructor sets. op_PointerDereference and op_MemberSelection return the pointer and throw
 * NullReferenceException when it is null, so a handle without an object fails at first access
 * instead of passing null on. Dispose(true) calls ReleaseOwned and Dispose(false) calls
 * FinalizeOwned. Dispose() suppresses finalization afterwards, so an explicitly disposed handle is
 * not released a second time through finalization.
 */
using System;
using System.Runtime.ExceptionServices;
using System.Xml.Serialization;
using System.Runtime.InteropServices;

namespace UtilsCLI
{
	public partial class NativeCreateCompleteHandle : IDisposable
	{
		/// <summary>
		/// Accepts the pointer as given; a null pointer is allowed here and only fails on
		/// dereference.
		/// </summary>
		public unsafe NativeCreateCompleteHandle(NativeCreateCompleteObject * p)
		{
			p_ = p;
		}
		
		/// <summary>
		/// Static form that op_MemberSelection forwards to; it throws instead of returning null.
		/// </summary>
		public static unsafe NativeCreateCompleteObject * op_PointerDereference(NativeCreateCompleteHandle ap)
		{
			var d = ap.p_;
			if (d == null)
			{
				throw new NullReferenceException("msclr::auto_ptr<>");
			}
			return d;
		}
		
		public unsafe NativeCreateCompleteObject * op_MemberSelection()
		{
			return op_PointerDereference(this);
		}
		
		
		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose( [MarshalAs( UnmanagedType.U1 )] bool A_0 )
		{
			if (A_0)
			{
				ReleaseOwned();
			}
			else
			{
				FinalizeOwned();
			}
		}
		public void Dispose()
		{
			Dispose( true );
			GC.SuppressFinalize( this );
		}
		
		private unsafe NativeCreateCompleteObject * p_;
	}

	public partial class NativeFailHandle : IDisposable
	{
		/// <summary>
		/// Same pattern as NativeCreateCompleteHandle; PublisherWrap uses this type for both of its
		/// failure adapters.
		/// </summary>
		public unsafe NativeFailHandle(NativeFailObject * p)
		{
			p_ = p;
		}
		
		public static unsafe NativeFailObject * op_PointerDereference(NativeFailHandle ap)
		{
			var d = ap.p_;
			if (d == null)
			{
				throw new NullReferenceException("msclr::auto_ptr<>");
			}
			return d;
		}
		
		public unsafe NativeFailObject * op_MemberSelection()
		{
			return op_PointerDereference(this);
		}
		
		
		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose( [MarshalAs( UnmanagedType.U1 )] bool A_0 )
		{
			if (A_0)
			{
				ReleaseOwned();
			}
			else
			{
				FinalizeOwned();
			}
		}
		public void Dispose()
		{
			Dispose( true );
			GC.SuppressFinalize( this );
		}
		
		private unsafe NativeFailObject * p_;
	}

	public partial class NativeUpdateCompleteHandle : IDisposable
	{
		/// <summary>
		/// Same pattern, although the pointee type is NativeUpdateObject.
		/// </summary>
		public unsafe NativeUpdateCompleteHandle(NativeUpdateObject * p)
		{
			p_ = p;
		}
		
		public static unsafe NativeUpdateObject * op_PointerDereference(NativeUpdateCompleteHandle ap)
		{
			var d = ap.p_;
			if (d == null)
			{
				throw new NullReferenceException("msclr::auto_ptr<>");
			}
			return d;
		}
		
		public unsafe NativeUpdateObject * op_MemberSelection()
		{
			return op_PointerDereference(this);
		}
		
		
		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose( [MarshalAs( UnmanagedType.U1 )] bool A_0 )
		{
			if (A_0)
			{
				ReleaseOwned();
			}
			else
			{
				FinalizeOwned();
			}
		}
		public void Dispose()
		{
			Dispose( true );
			GC.SuppressFinalize( this );
		}
		
		private unsafe NativeUpdateObject * p_;
	}
	
	public partial class NativeProgressHandle : IDisposable
	{
		/// <summary>
		/// Same pattern for the progress callback object.
		/// </summary>
		public unsafe NativeProgressHandle(NativeProgressObject * p)
		{
			p_ = p;
		}
		
		public static unsafe NativeProgressObject * op_PointerDereference(NativeProgressHandle ap)
		{
			var d = ap.p_;
			if (d == null)
			{
				throw new NullReferenceException("msclr::auto_ptr<>");
			}
			return d;
		}
		
		public unsafe NativeProgressObject * op_MemberSelection()
		{
			return op_PointerDereference(this);
		}
		
		
		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose( [MarshalAs( UnmanagedType.U1 )] bool A_0 )
		{
			if (A_0)
			{
				ReleaseOwned();
			}
			else
			{
				FinalizeOwned();
			}
		}
		public void Dispose()
		{
			Dispose( true );
			GC.SuppressFinalize( this );
		}
		
		private unsafe NativeProgressObject * p_;
	}
}
