/*
 * Sets up the ownership chain for a native parameter entry. NativeParamEntry and NativeParamLink
 * are opaque 4-byte native types whose Release methods pass the pointer to the matching
 * NativeMethods destroy call. ParamEntryHandle owns a NativeParamEntry pointer, and ParamEntryWrap
 * owns one handle and disposes it on Dispose.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using UtilsCLI;

[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size = 4)]
public unsafe struct NativeParamEntry
{
	[SpecialName]
	public static void Release(NativeParamEntry* entry)
	{
		NativeMethods.DestroyParamEntry(entry);
	}
}

[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size = 4)]
public unsafe struct NativeParamLink
{
	[SpecialName]
	public static void Release(NativeParamLink* link)
	{
		NativeMethods.DestroyParamLink(link);
	}
}

namespace UtilsCLI
{
	public unsafe partial class ParamEntryHandle : IDisposable
	{
		private NativeParamEntry* p_;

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

		public ParamEntryHandle(NativeParamEntry* p)
		{
			p_ = p;
		}

		/// <summary>
		/// Leaves the handle empty; Get then returns null, because this class has no null-checking
		/// dereference.
		/// </summary>
		public ParamEntryHandle()
		{
			p_ = null;
		}

		public NativeParamEntry* Get()
		{
			return p_;
		}
	}
}

namespace SteamLayerWrap
{
	public class ParamEntryWrap : IDisposable
	{
		private readonly ParamEntryHandle _paramEntry;

		public void ResetEntry()
		{
		}

		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			// Only an explicit Dispose releases the handle; when disposing is false, nothing is
			// released here.
			if (disposing)
			{
				((IDisposable)_paramEntry).Dispose();
			}
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
	}
}
