/*
 * Event data carrying a publish progress value; PublisherWrap raises it with 100 just before it
 * reports a completed update.
 */
using System;
using System.Xml.Serialization;
using UtilsCLI;

namespace SteamLayerWrap
{
	public class PublisherProgressEventArgs:EventArgs
	{
		private int _progress;
		public PublisherProgressEventArgs(int progress)
		{
			this.Progress=progress;
			
		}
		public int Progress
		{
			get
			{
				return _progress;
			}
			set
			{
				_progress = value;
			}
		}
	}
}
