/*
 * Wraps a native list of tag strings. NativeStringArray supplies copy and release helpers for a
 * 12-byte native array. SteamTagListHandle owns a SteamTagList pointer with a dereference that
 * throws on null. SteamTagListWrap builds lists from managed strings, compares two lists natively
 * and reads the element count, and disposing it disposes its handle.
 */
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using UtilsCLI;

[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size = 12)]
internal unsafe struct NativeStringArray
{
	/// <summary>
	/// Zeroes all three 4-byte words of target before AssignStringArray fills it from the first two
	/// words of source, so target never keeps stale values from earlier memory.
	/// </summary>
	[SpecialName]
	public static void CopyFrom(NativeStringArray* target, NativeStringArray* source)
	{
		*(int*)target = 0;
		*(int*)((byte*)target + 8) = 0;
		*(int*)((byte*)target + 4) = 0;
		NativeMethods.AssignStringArray(target, *(int*)source, *(int*)((byte*)source + 4));
	}

	[SpecialName]
	public static void Release(NativeStringArray* array)
	{
		NativeMethods.DestroyStringArray(array);
	}
}

namespace UtilsCLI
{
	public unsafe partial class SteamTagListHandle : IDisposable
	{
		private SteamTagList* p_;

		public SteamTagListHandle(SteamTagList* p)
		{
			p_ = p;
		}

		[SpecialName]
		public static SteamTagList* op_PointerDereference(SteamTagListHandle ap)
		{
			SteamTagList* pointer = ap.p_;
			if (pointer == null)
			{
				throw new NullReferenceException("msclr::auto_ptr<>");
			}
			return pointer;
		}

		[SpecialName]
		public SteamTagList* op_MemberSelection()
		{
			return op_PointerDereference(this);
		}

		public SteamTagList* Get()
		{
			return p_;
		}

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
	}
}

namespace SteamLayerWrap
{
	public unsafe partial class SteamTagListWrap : IDisposable
	{
		private readonly SteamTagListHandle _nativeSteamTagList;

		public SteamTagListWrap(List<string> tags) : this()
		{
			// If any Add throws, completed stays false and the finally block disposes this
			// instance before the exception propagates, since the caller never receives the
			// object. A null tags list throws inside foreach and takes the same path.
			bool completed = false;
			try
			{
				foreach (string tag in tags)
				{
					Add(tag);
				}
				completed = true;
			}
			finally
			{
				if (!completed)
				{
					((IDisposable)this).Dispose();
				}
			}
		}

		[return: MarshalAs(UnmanagedType.U1)]
		public override bool Equals(object o)
		{
			// Only an instance of exactly the same runtime type can compare equal; null and
			// subclasses return false. The content comparison is done natively by
			// SteamTagListEquals.
			if (o != null && GetType() == o.GetType())
			{
				SteamTagList* otherTagList = (o as SteamTagListWrap)._nativeSteamTagList.Get();
				return NativeMethods.SteamTagListEquals(_nativeSteamTagList.Get(), otherTagList);
			}
			return false;
		}

		public int Count
		{
			get
			{
				// Read on every call from the second 4-byte field of the native list, after the
				// dereference that throws on null.
				return *(int*)((byte*)SteamTagListHandle.op_PointerDereference(_nativeSteamTagList) + 4);
			}
		}

		public SteamTagList* GetNativeSteamTagList()
		{
			return _nativeSteamTagList.Get();
		}

		public void ResetTags()
		{
		}

		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			// Only an explicit Dispose releases the tag list handle; when disposing is false,
			// nothing is released here.
			if (disposing)
			{
				((IDisposable)_nativeSteamTagList).Dispose();
			}
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
	}
}
