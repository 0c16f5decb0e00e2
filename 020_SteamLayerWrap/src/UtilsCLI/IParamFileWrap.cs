/*
 * Owns a native parameter file. ParamFileHandle keeps the pointer, throws from
 * op_PointerDereference when it is null and runs DestroyOwned or FinalizeOwned on Dispose.
 * ParamFileWrap disposes its handle in turn and exposes the underlying IParamFile.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using UtilsCLI;

namespace UtilsCLI
{
	public unsafe partial class ParamFileHandle : IDisposable
	{
		private NativeParamFile* p_;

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

		public ParamFileHandle(NativeParamFile* p)
		{
			p_ = p;
		}

		[SpecialName]
		public static NativeParamFile* op_PointerDereference(ParamFileHandle ap)
		{
			NativeParamFile* pointer = ap.p_;
			if (pointer == null)
			{
				throw new NullReferenceException("msclr::auto_ptr<>");
			}
			return pointer;
		}

		[SpecialName]
		public NativeParamFile* op_MemberSelection()
		{
			return op_PointerDereference(this);
		}

		public NativeParamFile* Get()
		{
			return p_;
		}
	}
}

namespace SteamLayerWrap
{
	public unsafe class ParamFileWrap : IDisposable
	{
		private readonly ParamFileHandle _paramFile;

		public IParamFile* GetNative()
		{
			// Treats the first pointer-sized field of the NativeParamFile as an IParamFile pointer
			// and returns that value. Get is used here, so this path has no null check.
			return *(IParamFile**)_paramFile.Get();
		}

		public void ResetFile()
		{
		}

		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				((IDisposable)_paramFile).Dispose();
			}
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
	}
}
