/*
 * Bridges a native matchmaking service to .NET events. Each of three handle classes owns a pointer
 * to one native callback adapter and releases it on Dispose. MatchmakingServiceWrap holds one of
 * each handle plus a raw pointer to the native service. Its private On...Handler methods copy raw
 * callback arguments into EventArgs objects and raise RefreshComplete, ServerResponded or
 * ServerFailedToRespond synchronously, on the thread that called them. Guard methods check the
 * filter, the service's state and native result codes. ServerFilterWrap collects key/value filter
 * pairs, and PublishedVisibility exposes three fixed integer codes.
 */
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using UtilsCLI;

namespace UtilsCLI
{
	public unsafe partial class RefreshCompleteHandle : IDisposable
	{
		/// <summary>
		/// Owned adapter pointer; while it is null, op_PointerDereference and op_MemberSelection
		/// throw instead of returning it.
		/// </summary>
		private NativeRefreshCompleteAdapter* p_;

		public RefreshCompleteHandle(NativeRefreshCompleteAdapter* p)
		{
			p_ = p;
		}

		/// <summary>
		/// Returns the owned pointer but throws NullReferenceException when it is null, so a caller
		/// never goes on to dereference a null adapter.
		/// </summary>
		[SpecialName]
		public static NativeRefreshCompleteAdapter* op_PointerDereference(RefreshCompleteHandle ap)
		{
			NativeRefreshCompleteAdapter* pointer = ap.p_;
			if (pointer == null)
			{
				throw new NullReferenceException("msclr::auto_ptr<>");
			}
			return pointer;
		}

		/// <summary>
		/// Instance form of op_PointerDereference with the same null check.
		/// </summary>
		[SpecialName]
		public NativeRefreshCompleteAdapter* op_MemberSelection()
		{
			return op_PointerDereference(this);
		}

		/// <summary>
		/// True comes from an explicit Dispose and runs DestroyOwned. False is the finalizer branch
		/// of the dispose pattern and runs FinalizeOwned instead.
		/// </summary>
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
			// Suppressing finalization after cleanup keeps the finalizer branch from running a
			// second time.
			GC.SuppressFinalize(this);
		}
	}

	public unsafe partial class ServerRespondedHandle : IDisposable
	{
		private NativeServerRespondedAdapter* p_;

		public ServerRespondedHandle(NativeServerRespondedAdapter* p)
		{
			p_ = p;
		}

		[SpecialName]
		public static NativeServerRespondedAdapter* op_PointerDereference(ServerRespondedHandle ap)
		{
			NativeServerRespondedAdapter* pointer = ap.p_;
			if (pointer == null)
			{
				throw new NullReferenceException("msclr::auto_ptr<>");
			}
			return pointer;
		}

		[SpecialName]
		public NativeServerRespondedAdapter* op_MemberSelection()
		{
			return op_PointerDereference(this);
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

	public unsafe partial class ServerFailedToRespondHandle : IDisposable
	{
		private NativeServerFailedToRespondAdapter* p_;

		public ServerFailedToRespondHandle(NativeServerFailedToRespondAdapter* p)
		{
			p_ = p;
		}

		[SpecialName]
		public static NativeServerFailedToRespondAdapter* op_PointerDereference(ServerFailedToRespondHandle ap)
		{
			NativeServerFailedToRespondAdapter* pointer = ap.p_;
			if (pointer == null)
			{
				throw new NullReferenceException("msclr::auto_ptr<>");
			}
			return pointer;
		}

		[SpecialName]
		public NativeServerFailedToRespondAdapter* op_MemberSelection()
		{
			return op_PointerDereference(this);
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
	/// <summary>
	/// Accumulates filter pairs in insertion order; adding the same key twice keeps two separate
	/// entries.
	/// </summary>
	public class ServerFilterWrap
	{
		public void AddFilter(string key, string value)
		{
			// Null, empty or whitespace-only keys are rejected. The value is stored as given, even
			// when it is null.
			if (string.IsNullOrWhiteSpace(key))
			{
				throw new ArgumentException("key");
			}
			_pairs.Add(new Tuple<string, string>(key, value));
		}

		/// <summary>
		/// Initialized at declaration, so AddFilter works on a newly constructed instance without
		/// further setup.
		/// </summary>
		private List<Tuple<string, string>> _pairs = new List<Tuple<string, string>>();
	}

	/// <summary>
	/// Carries only the server count from the native refresh-complete callback.
	/// </summary>
	public class RefreshCompletedEventArgs : EventArgs
	{
		private int _serverCount;

		public int ServerCount
		{
			get { return _serverCount; }
			set { _serverCount = value; }
		}
	}

	public class ServerRespondedEventArgs : EventArgs
	{
		private int _serverIndex;
		/// <summary>
		/// Stays null when the native callback supplied no server item.
		/// </summary>
		private GameServerItemWrap _serverInfo;

		public int ServerIndex
		{
			get { return _serverIndex; }
			set { _serverIndex = value; }
		}

		public GameServerItemWrap ServerInfo
		{
			get { return _serverInfo; }
			set { _serverInfo = value; }
		}
	}

	public class ServerFailedToRespondEventArgs : EventArgs
	{
		private int _serverIndex;

		public int ServerIndex
		{
			get { return _serverIndex; }
			set { _serverIndex = value; }
		}
	}

	public unsafe class MatchmakingServiceWrap : IDisposable
	{
		private EventHandler<RefreshCompletedEventArgs> _refreshComplete;
		private EventHandler<ServerRespondedEventArgs> _serverResponded;
		private EventHandler<ServerFailedToRespondEventArgs> _serverFailedToRespond;
		/// <summary>
		/// Dispose does not release this pointer; it releases only the three adapter handles.
		/// </summary>
		private Steam.MatchmakingService* _nativeService;
		/// <summary>
		/// Each handle owns one native callback adapter; Dispose(bool) releases them in the reverse
		/// of this declaration order.
		/// </summary>
		private readonly RefreshCompleteHandle _RefreshCompleteHandlerAdapter;
		private readonly ServerRespondedHandle _ServerRespondedHandlerAdapter;
		private readonly ServerFailedToRespondHandle _ServerFailedToRespondHandlerAdapter;

		public virtual event EventHandler<RefreshCompletedEventArgs> RefreshComplete
		{
			// Synchronized accessors lock the instance, so two threads subscribing or
			// unsubscribing at once cannot lose a delegate during the read-combine-write of the
			// field.
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				_refreshComplete = (EventHandler<RefreshCompletedEventArgs>)Delegate.Combine(_refreshComplete, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				_refreshComplete = (EventHandler<RefreshCompletedEventArgs>)Delegate.Remove(_refreshComplete, value);
			}
		}

		[SpecialName]
		protected virtual void raise_RefreshComplete(object value0, RefreshCompletedEventArgs value1)
		{
			// Copying the field to a local first means that an unsubscribe on another thread
			// between the null check and the call cannot leave a null delegate to invoke.
			EventHandler<RefreshCompletedEventArgs> evt = _refreshComplete;
			if (evt != null)
			{
				evt(value0, value1);
			}
		}

		public virtual event EventHandler<ServerRespondedEventArgs> ServerResponded
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				_serverResponded = (EventHandler<ServerRespondedEventArgs>)Delegate.Combine(_serverResponded, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				_serverResponded = (EventHandler<ServerRespondedEventArgs>)Delegate.Remove(_serverResponded, value);
			}
		}

		[SpecialName]
		protected virtual void raise_ServerResponded(object value0, ServerRespondedEventArgs value1)
		{
			EventHandler<ServerRespondedEventArgs> evt = _serverResponded;
			if (evt != null)
			{
				evt(value0, value1);
			}
		}

		public virtual event EventHandler<ServerFailedToRespondEventArgs> ServerFailedToRespond
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				_serverFailedToRespond = (EventHandler<ServerFailedToRespondEventArgs>)Delegate.Combine(_serverFailedToRespond, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				_serverFailedToRespond = (EventHandler<ServerFailedToRespondEventArgs>)Delegate.Remove(_serverFailedToRespond, value);
			}
		}

		[SpecialName]
		protected virtual void raise_ServerFailedToRespond(object value0, ServerFailedToRespondEventArgs value1)
		{
			EventHandler<ServerFailedToRespondEventArgs> evt = _serverFailedToRespond;
			if (evt != null)
			{
				evt(value0, value1);
			}
		}

		public void CancelRequest()
		{
			NativeMethods.CancelMatchmakingRequest(_nativeService);
		}

		/// <summary>
		/// True whenever the 32-bit value at byte offset 48 of the native service object is
		/// nonzero. The value is read on every access, not cached.
		/// </summary>
		public bool IsProcessingRequest
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get
			{
				return *(int*)((byte*)_nativeService + 48) != 0;
			}
		}

		/// <summary>
		/// The null filter is checked first, so it raises ArgumentNullException even when the
		/// service is not ready. Otherwise a zero 32-bit value at byte offset 40 of the native
		/// service raises InvalidOperationException.
		/// </summary>
		private void CheckRequest(ServerFilterWrap filter)
		{
			if (filter == null)
			{
				throw new ArgumentNullException("filter");
			}
			if (*(int*)((byte*)_nativeService + 40) == 0)
			{
				throw new InvalidOperationException("SteamSDK has not been initialized yet");
			}
		}

		/// <summary>
		/// Converts two native result codes into exceptions: STUB reports an uninitialized SDK, and
		/// INVALID reports that an earlier request is still outstanding. Every other result returns
		/// without error.
		/// </summary>
		private void CheckReturnValue(Steam.ERequestResult result)
		{
			if (result == Steam.ERequestResult.k_eMMRequest_STUB)
			{
				throw new InvalidOperationException("SteamSDK not initialized");
			}
			if (result == Steam.ERequestResult.k_eMMRequest_INVALID)
			{
				throw new InvalidOperationException("Still processing last request. Please call Cancel() or check if there is an outstanding request using IsProcessingRequest property");
			}
		}

		/// <summary>
		/// Only nServerCount is forwarded; the service pointer, request context and response code
		/// go no further.
		/// </summary>
		private void OnRefreshCompleteHandler(Steam.MatchmakingService* service, int nServerCount, void* pRequestContext, EMatchMakingServerResponse response)
		{
			RefreshCompletedEventArgs e = new RefreshCompletedEventArgs();
			e.ServerCount = nServerCount;
			raise_RefreshComplete(this, e);
		}

		private void OnServerRespondedHandler(Steam.MatchmakingService* service, void* pRequestContext, int nServerIndex, gameserveritem_t* gameServerItem)
		{
			ServerRespondedEventArgs e = new ServerRespondedEventArgs();
			e.ServerIndex = nServerIndex;
			// Subscribers must check ServerInfo for null before reading server details, because
			// this branch is skipped when the native item is null.
			if (gameServerItem != null)
			{
				e.ServerInfo = new GameServerItemWrap(gameServerItem);
			}
			raise_ServerResponded(this, e);
		}

		/// <summary>
		/// Forwards only the server index; the service pointer and request context are not passed
		/// on.
		/// </summary>
		private void OnServerFailedToRespondHandler(Steam.MatchmakingService* service, void* pRequestContext, int nServerIndex)
		{
			ServerFailedToRespondEventArgs e = new ServerFailedToRespondEventArgs();
			e.ServerIndex = nServerIndex;
			raise_ServerFailedToRespond(this, e);
		}

		public void ResetService()
		{
		}

		/// <summary>
		/// Nested try/finally blocks ensure all three adapters are disposed even if one Dispose
		/// throws: failed-to-respond first, then responded, then refresh-complete. When disposing
		/// is false, nothing is released here.
		/// </summary>
		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				try
				{
					((IDisposable)_ServerFailedToRespondHandlerAdapter).Dispose();
				}
				finally
				{
					try
					{
						((IDisposable)_ServerRespondedHandlerAdapter).Dispose();
					}
					finally
					{
						((IDisposable)_RefreshCompleteHandlerAdapter).Dispose();
					}
				}
			}
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// These delegate types mirror the three native callback signatures, so their parameter
		/// lists must stay identical to the matching On...Handler methods.
		/// </summary>
		private delegate void RefreshCompleteHandlerSignalDelegate(Steam.MatchmakingService* service, int nServerCount, void* pRequestContext, EMatchMakingServerResponse response);
		private delegate void ServerFailedToRespondHandlerSignalDelegate(Steam.MatchmakingService* service, void* pRequestContext, int nServerIndex);
		private delegate void ServerRespondedHandlerSignalDelegate(Steam.MatchmakingService* service, void* pRequestContext, int nServerIndex, gameserveritem_t* gameServerItem);
	}

	/// <summary>
	/// Read-only integer codes: 0 for public, 1 for friends-only and 2 for private. The static
	/// constructor assigns them before first use, and there are no setters.
	/// </summary>
	public class PublishedVisibility
	{
		private static int _public;
		private static int _friendsOnly;
		private static int _private;

		static PublishedVisibility()
		{
			_public = 0;
			_friendsOnly = 1;
			_private = 2;
		}

		public static int Public
		{
			get { return _public; }
		}

		public static int FriendsOnly
		{
			get { return _friendsOnly; }
		}

		public static int Private
		{
			get { return _private; }
		}
	}
}
