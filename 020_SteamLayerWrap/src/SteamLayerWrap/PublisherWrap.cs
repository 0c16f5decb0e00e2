/*
 * Exposes a native publisher to managed code through five events: progress, publish complete,
 * publish fail, create-item complete and create-item fail. Subscriptions pass through synchronized
 * add/remove accessors into private delegate fields, which both the protected raise_ methods and
 * the private callback handlers read. The handlers turn native results into event-args objects
 * before they invoke subscribers, and an update completion reports progress 100 before it raises
 * OnPublishComplete. Dispose releases the five UtilsCLI adapter objects held in readonly fields.
 */
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using Steam;
using UtilsCLI;
using log4net;

namespace SteamLayerWrap
{
	public class PublisherWrap : IDisposable
	{
		private EventHandler<PublisherProgressEventArgs> _onProgressChanged;


		private EventHandler<PublisherCompleteEventArgs> _onPublishComplete;


		private EventHandler<PublisherFailEventArgs> _onPublishFail;


		private EventHandler<CreateItemOnlyCompleteEventArgs> _onCreateItemComplete;


		private EventHandler<CreateItemOnlyFailedEventArgs> _onCreateItemFailed;

		/// <summary>
		/// Adapter objects for the callbacks, one per callback kind. They live as long as the
		/// wrapper and are released together in Dispose(bool).
		/// </summary>
		private readonly UtilsCLI.NativeCreateCompleteHandle _CreateItemOnlyCompleteAdapter;

		private readonly UtilsCLI.NativeFailHandle _CreateItemOnlyFailedAdapter;

		private readonly UtilsCLI.NativeUpdateCompleteHandle _UpdateCompleteAdapter;

		private readonly UtilsCLI.NativeFailHandle _UpdateFailAdapter;

		private readonly UtilsCLI.NativeProgressHandle _ProgressChangedImplAdapter;
		private unsafe IPublisher* _nativePublisher;
		/// <summary>
		/// Private delegate types whose signatures mirror the native callbacks: ids and progress
		/// are passed by value, file info and error buffers by pointer.
		/// </summary>
		private delegate void CreateItemOnlyCompleteSignalDelegate(ulong A_0);
		private unsafe delegate void CreateItemOnlyFailedSignalDelegate(NativeBufferReleaser* A_0);
		private delegate void ProgressChangedImplSignalDelegate(ulong A_0, DownloadProgress A_1);
		private unsafe delegate void UpdateCompleteSignalDelegate(SteamFileInfo* A_0);
		private unsafe delegate void UpdateFailSignalDelegate(NativeBufferReleaser* A_0);
		private void Reserved()
		{
		}
		public event EventHandler<PublisherProgressEventArgs> OnProgressChanged
		{
			// Synchronized locks on this instance, so concurrent add and remove calls cannot lose
			// a combined delegate; the reads in the raise_ methods take no lock.
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				_onProgressChanged = (EventHandler<PublisherProgressEventArgs>)Delegate.Combine(_onProgressChanged, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				_onProgressChanged = (EventHandler<PublisherProgressEventArgs>)Delegate.Remove(_onProgressChanged, value);
			}
		}
		
		/// <summary>
		/// Copies the field to a local before the null check, so a handler removed on another
		/// thread between the check and the call cannot cause a NullReferenceException. The other
		/// four raise_ methods follow the same pattern.
		/// </summary>
		protected void raise_OnProgressChanged(object value0, PublisherProgressEventArgs value1)
		{
			EventHandler<PublisherProgressEventArgs> d;
			d = _onProgressChanged;
			;
			if (d != null)
			{
				d(value0, value1);
			}
		}
		public event EventHandler<PublisherCompleteEventArgs> OnPublishComplete
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				_onPublishComplete = (EventHandler<PublisherCompleteEventArgs>)Delegate.Combine(_onPublishComplete, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				_onPublishComplete = (EventHandler<PublisherCompleteEventArgs>)Delegate.Remove(_onPublishComplete, value);
			}
		}
		
		protected void raise_OnPublishComplete(object value0, PublisherCompleteEventArgs value1)
		{
			EventHandler<PublisherCompleteEventArgs> d;
			d = _onPublishComplete;
			;
			if (d != null)
			{
				d(value0, value1);
			}
		}
		public event EventHandler<PublisherFailEventArgs> OnPublishFail
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				_onPublishFail = (EventHandler<PublisherFailEventArgs>)Delegate.Combine(_onPublishFail, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				_onPublishFail = (EventHandler<PublisherFailEventArgs>)Delegate.Remove(_onPublishFail, value);
			}
		}
		
		protected void raise_OnPublishFail(object value0, PublisherFailEventArgs value1)
		{
			EventHandler<PublisherFailEventArgs> d;
			d = _onPublishFail;
			;
			if (d != null)
			{
				d(value0, value1);
			}
		}
		public event EventHandler<CreateItemOnlyCompleteEventArgs> OnCreateItemComplete
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				_onCreateItemComplete = (EventHandler<CreateItemOnlyCompleteEventArgs>)Delegate.Combine(_onCreateItemComplete, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				_onCreateItemComplete = (EventHandler<CreateItemOnlyCompleteEventArgs>)Delegate.Remove(_onCreateItemComplete, value);
			}
		}
		
		protected void raise_OnCreateItemComplete(object value0, CreateItemOnlyCompleteEventArgs value1)
		{
			EventHandler<CreateItemOnlyCompleteEventArgs> d;
			d = _onCreateItemComplete;
			;
			if (d != null)
			{
				d(value0, value1);
			}
		}
		public event EventHandler<CreateItemOnlyFailedEventArgs> OnCreateItemFailed
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				_onCreateItemFailed = (EventHandler<CreateItemOnlyFailedEventArgs>)Delegate.Combine(_onCreateItemFailed, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				_onCreateItemFailed = (EventHandler<CreateItemOnlyFailedEventArgs>)Delegate.Remove(_onCreateItemFailed, value);
			}
		}
		
		protected void raise_OnCreateItemFailed(object value0, CreateItemOnlyFailedEventArgs value1)
		{
			EventHandler<CreateItemOnlyFailedEventArgs> d;
			d = _onCreateItemFailed;
			;
			if (d != null)
			{
				d(value0, value1);
			}
		}
		/// <summary>
		/// One log4net logger, shared by all instances, under the name SteamLayerWrap.Publisher.
		/// </summary>
		static ILog _logger = log4net.LogManager.GetLogger( "SteamLayerWrap.Publisher" );
		
		/// <summary>
		/// Handles a create-item completion: wraps the id in CreateItemOnlyCompleteEventArgs,
		/// leaving IsNewItem false. It then raises OnCreateItemComplete, with this as sender, when
		/// there is a subscriber.
		/// </summary>
		private void OnCreateItemOnlyComplete(ulong A_0)
		{
			EventHandler<CreateItemOnlyCompleteEventArgs> d;
			CreateItemOnlyCompleteEventArgs i;
			i = new CreateItemOnlyCompleteEventArgs(A_0);
			d = _onCreateItemComplete;
			;
			if (d != null)
			{
				d((object)this, i);
			}
		}
		/// <summary>
		/// Handles an update completion in two steps. First it raises OnProgressChanged with 100 so
		/// progress listeners reach the end; then it wraps the native file info in
		/// SteamFileInfoWrap and raises OnPublishComplete. The progress event fires even when no
		/// completion handler is subscribed.
		/// </summary>
		private unsafe void OnUpdateComplete(SteamFileInfo* A_0)
		{
			EventHandler<PublisherCompleteEventArgs> d;
			EventHandler<PublisherProgressEventArgs> i;
			PublisherCompleteEventArgs n;
			PublisherProgressEventArgs o;
			o = new PublisherProgressEventArgs(100);
			i = _onProgressChanged;
			;
			if (i != null)
			{
				i((object)this, o);
			}
			n = new PublisherCompleteEventArgs(new SteamFileInfoWrap(A_0));
			d = _onPublishComplete;
			;
			if (d != null)
			{
				d((object)this, n);
			}
		}
		
		
		/// <summary>
		/// Works only when A_0 is true. The nested try/finally chain disposes the adapters in this
		/// order: progress, update-fail, update-complete, create-fail, create-complete. Each next
		/// call sits in a finally, so an exception from one Dispose does not stop the later ones.
		/// </summary>
		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose( [MarshalAs( UnmanagedType.U1 )] bool A_0 )
		{
			if (A_0)
			{
				try
				{
					return;
				}
				finally
				{
					try
					{
						((IDisposable)_ProgressChangedImplAdapter).Dispose();
					}
					finally
					{
						try
						{
							((IDisposable)_UpdateFailAdapter).Dispose();
						}
						finally
						{
							try
							{
								((IDisposable)_UpdateCompleteAdapter).Dispose();
							}
							finally
							{
								try
								{
									((IDisposable)_CreateItemOnlyFailedAdapter).Dispose();
								}
								finally
								{
									((IDisposable)_CreateItemOnlyCompleteAdapter).Dispose();
								}
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Releases the adapters through Dispose(true), then tells the GC to skip finalization for
		/// this object.
		/// </summary>
		public void Dispose()
		{
			Dispose( true );
			GC.SuppressFinalize( this );
		}
	};
}
