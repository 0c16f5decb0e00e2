/*
 * Wraps a native manager configuration owned by ManagerConfigHandle and reads values directly from
 * its memory at fixed byte offsets. Three tag lists become string lists, an addon tag list is
 * wrapped in SteamTagListWrap, and RulesReqPoolSize is read as an integer. ConsumerAppId exists
 * only on the managed side and is never written to the native config. Disposing the wrapper
 * disposes the handle. ParamFileParseException is a plain exception type with message and
 * parameterless constructors.
 */
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using log4net;
using UtilsCLI;

namespace UtilsCLI
{
	public unsafe partial class ManagerConfigHandle : IDisposable
	{
		private Steam.ManagerConfig* p_;

		public ManagerConfigHandle(Steam.ManagerConfig* p)
		{
			p_ = p;
		}

		[SpecialName]
		public static Steam.ManagerConfig* op_PointerDereference(ManagerConfigHandle ap)
		{
			Steam.ManagerConfig* pointer = ap.p_;
			if (pointer == null)
			{
				throw new NullReferenceException("msclr::auto_ptr<>");
			}
			return pointer;
		}

		[SpecialName]
		public Steam.ManagerConfig* op_MemberSelection()
		{
			return op_PointerDereference(this);
		}

		public Steam.ManagerConfig* Get()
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
	public unsafe partial class ManagerConfigWrap : IDisposable
	{
		private static ILog _logger = LogManager.GetLogger("ManagerConfigWrap");

		private uint _consumerAppId;
		private readonly ManagerConfigHandle _cfg;

		public Steam.ManagerConfig* GetNativeManagerConfig()
		{
			return _cfg.Get();
		}

		public List<string> GetAllTags()
		{
			// Dereferencing through the handle makes a null config throw NullReferenceException
			// before GetTagTiltleList reads the list. The same applies to the lists at offsets 36
			// and 48 below.
			Steam.ManagerConfig* managerConfig = ManagerConfigHandle.op_PointerDereference(_cfg);
			return GetTagTiltleList((SteamTagList*)((byte*)managerConfig + 24));
		}

		public List<string> GetAvailableTags()
		{
			Steam.ManagerConfig* managerConfig = ManagerConfigHandle.op_PointerDereference(_cfg);
			return GetTagTiltleList((SteamTagList*)((byte*)managerConfig + 36));
		}

		public List<string> GetRequiredTags()
		{
			Steam.ManagerConfig* managerConfig = ManagerConfigHandle.op_PointerDereference(_cfg);
			return GetTagTiltleList((SteamTagList*)((byte*)managerConfig + 48));
		}

		public uint ConsumerAppId
		{
			get
			{
				return _consumerAppId;
			}
			set
			{
				_consumerAppId = value;
			}
		}

		public SteamTagListWrap GetAddonTagList()
		{
			// Builds a new SteamTagListWrap over the address at byte offset 112. Unlike the tag
			// getters, this reads the pointer with Get, which does not throw on null.
			return new SteamTagListWrap((SteamTagList*)((byte*)_cfg.Get() + 112));
		}

		public int RulesReqPoolSize
		{
			get
			{
				// Read from the native config on every access; nothing is cached on the managed
				// side.
				return *(int*)((byte*)ManagerConfigHandle.op_PointerDereference(_cfg) + 148);
			}
		}

		public void ReleaseConfig()
		{
		}

		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			// When disposing is false, nothing is released here, including the handle.
			if (disposing)
			{
				((IDisposable)_cfg).Dispose();
			}
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
	}

	public class ParamFileParseException : Exception
	{
		public ParamFileParseException(string message)
			: base(message)
		{
		}

		public ParamFileParseException()
		{
		}
	}
}
