/*
 * Event data for a change in a published item's state: the id plus the old and new states as
 * UGCItemStateWrap snapshots.
 */
using System;
using Steam.Query;

namespace SteamLayerWrap
{
	public class UGCItemStatusChangedEventArgs : EventArgs
	{
		private ulong _publishedId;
		private UGCItemStateWrap _oldState;
		private UGCItemStateWrap _newState;
		/// <summary>
		/// Copies both native states right away, so the pointers need to be valid only during this
		/// call. The id comes from the argument, not from the states.
		/// </summary>
		public unsafe UGCItemStatusChangedEventArgs(ulong publishedId, UGCItemState* oldState, UGCItemState* newState)
		{
			PublishedId = publishedId;
			OldState = new UGCItemStateWrap(oldState);
			NewState = new UGCItemStateWrap(newState);
		}
		public UGCItemStatusChangedEventArgs(ulong publishedId, UGCItemStateWrap oldState, UGCItemStateWrap newState)
		{
			PublishedId = publishedId;
			OldState = oldState;
			NewState = newState;
		}
		public ulong PublishedId
		{
			get
			{
				return _publishedId;
			}
			set
			{
				_publishedId = value;
			}
		}
		
		public UGCItemStateWrap OldState
		{
			get
			{
				return _oldState;
			}
			set
			{
				_oldState = value;
			}
		}
		
		public UGCItemStateWrap NewState
		{
			get
			{
				return _newState;
			}
			set
			{
				_newState = value;
			}
		}
	}
}
