/*
 * Holds a done/total byte-count pair for a download and formats it for logs and display. The pair
 * comes either from plain numbers or from a native Steam.DownloadProgress struct.
 */
using System.Xml.Serialization;
using Steam;
using Utils;

namespace SteamLayerWrap
{
    public class DownloadProgressWrap
    {
        private ulong total;
        private ulong done;

        public DownloadProgressWrap(ulong done, ulong total)
        {
        	this.total = total;
	        this.done = done;

	        this.LogDump();
        }
        /// <summary>
        /// Copies both counts out of the native struct at once, so the wrapper never keeps the
        /// pointer; progress must point to a valid struct for the duration of the call.
        /// </summary>
        public unsafe DownloadProgressWrap(Steam.DownloadProgress *progress)
        {
        	done = progress->Done;
        	total = progress->Total;
        	
        	LogDump();
        }
        public string LogDump()
        {
            return string.Format("[Total]={0}, [Done]={1}", total, done);
        }
    	
        public ulong Total
        {
            get { return total; }
            set { total = value; }
        }
        public ulong Done
        {
            get { return done; }
            set { done = value; }
        }

        /// <summary>
        /// Same text as LogDump but with a B unit after each count; for example, 40 done of 100
        /// gives "[Total]=100 B, [Done]=40 B".
        /// </summary>
        public override string ToString()
        {
            return string.Format("[Total]={0} B, [Done]={1} B", total, done);
        }
    }
}
