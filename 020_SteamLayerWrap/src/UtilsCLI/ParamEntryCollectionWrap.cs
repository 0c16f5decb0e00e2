/*
 * Owns a native collection of parameter entries. NativeParamEntryCollection.Release passes the
 * pointer to NativeMethods.DestroyParamEntryCollection. ParamEntryCollectionHandle holds that
 * pointer, offers a dereference that throws on null, and uses DestroyOwned or FinalizeOwned for
 * cleanup. ParamEntryCollectionWrap owns one handle and exposes lookup of entries by name.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using UtilsCLI;

[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size = 4)]
public unsafe struct NativeParamEntryCollection
{
	[SpecialName]
	public static void Release(NativeParamEntryCollection* collection)
	{
		NativeMethods.DestroyParamEntryCollection(collection);
	}
}

namespace UtilsCLI
{
	public unsafe partial class ParamEntryCollectionHandle : IDisposable
	{
		/// <summary>
		/// Owned collection pointer; op_PointerDereference and op_MemberSelection refuse to return
		/// it while it is null.
		/// </summary>
		private NativeParamEntryCollection* p_;

		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				DestroyOwned();
			}
			else
			{
				FinalizeOwned();
			}
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		public ParamEntryCollectionHandle(NativeParamEntryCollection* p)
		{
			p_ = p;
		}

		[SpecialName]
		public static NativeParamEntryCollection* op_PointerDereference(ParamEntryCollectionHandle ap)
		{
			NativeParamEntryCollection* pointer = ap.p_;
			if (pointer == null)
			{
				throw new NullReferenceException("msclr::auto_ptr<>");
			}
			return pointer;
		}

		[SpecialName]
		public NativeParamEntryCollection* op_MemberSelection()
		{
			return op_PointerDereference(this);
		}
	}
}

namespace SteamLayerWrap
{
	public partial class ParamEntryCollectionWrap : IDisposable
	{
		private readonly ParamEntryCollectionHandle _coll;

		[SpecialName]
		public ParamEntryWrap op_Subscript(string name)
		{
			return Get(name);
		}

		public void ResetCollection()
		{
		}

		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			// Only an explicit Dispose releases the collection handle; when disposing is false,
			// nothing is released here.
			if (disposing)
			{
				((IDisposable)_coll).Dispose();
			}
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
	}
}
