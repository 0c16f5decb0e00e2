/*
 * Owns a native IParamFileSerializer pointer through ParamFileSerializerHandle, whose
 * op_PointerDereference throws NullReferenceException when the pointer is null.
 * ParamFileSerializerWrap disposes its handle when it is disposed itself.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using UtilsCLI;

namespace UtilsCLI
{
	public unsafe partial class ParamFileSerializerHandle : IDisposable
	{
		private IParamFileSerializer* p_;

		public void Dispose()
		{
			// Runs Dispose(true), then suppresses finalization so cleanup does not run again from
			// the finalizer.
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		public ParamFileSerializerHandle(IParamFileSerializer* p)
		{
			p_ = p;
		}

		[SpecialName]
		public static IParamFileSerializer* op_PointerDereference(ParamFileSerializerHandle ap)
		{
			IParamFileSerializer* pointer = ap.p_;
			if (pointer == null)
			{
				throw new NullReferenceException("msclr::auto_ptr<>");
			}
			return pointer;
		}

		[SpecialName]
		public IParamFileSerializer* op_MemberSelection()
		{
			return op_PointerDereference(this);
		}
	}
}

namespace SteamLayerWrap
{
	public class ParamFileSerializerWrap : IDisposable
	{
		private readonly ParamFileSerializerHandle _serializer;

		public void ResetSerializer()
		{
		}

		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			// Only an explicit Dispose releases the serializer handle; when disposing is false,
			// nothing is released here.
			if (disposing)
			{
				((IDisposable)_serializer).Dispose();
			}
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
	}
}
