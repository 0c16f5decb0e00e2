/*
 * Defines the data-contract event arguments used by the downloader: a file's name, handles and
 * size; a copy variant that adds a destination; and progress counts with a derived percentage.
 * Each has a one-line LogDump.
 */
using System;
using System.Runtime.Serialization;
using SteamLayerWrap;

namespace SteamLayerWrap
{
    [DataContract]
    public class FileDownloadArg : EventArgs
    {
        [DataMember]
        public string Filename { get; set; }

        [DataMember]
        public UInt64 FileHandle { get; set; }

        [DataMember]
        public UInt64 PublishedId { get; set; }

        [DataMember]
        public int FileSize { get; set; }

        public string LogDump()
        {
            return string.Format("[Filename]={0}, [FileHandle]={1}, [PublishedId]={2}, [FileSize]={3}", Filename, FileHandle, PublishedId, FileSize);
        }
    }


    [DataContract]
    public class FileDownloadAndCopyArg : FileDownloadArg
    {
        [DataMember]
        public string Destination { get; set; }

        /// <summary>
        /// Hides the base LogDump rather than overriding it, so a call through a FileDownloadArg
        /// reference leaves out Destination.
        /// </summary>
        public new string LogDump()
        {
            return base.LogDump() + string.Format(", [Destination]={0}", Destination);
        }
    }

    [DataContract]
    public class DownloadProgressArg : EventArgs
    {
        [DataMember]
        public int Total { get; set; }

        [DataMember]
        public int Done { get; set; }

        public float Percentage
        {
            get
            {
                // A zero or negative Total gives 0 instead of dividing by zero.
                if (Total <= 0)
                {
                    return
                    0f;
                }

                // Done 25 of Total 200 gives 25 / 200 * 100 = 12.5; a Done above Total yields more
                // than 100.
                return (float)((double)((float)Done) / (float)Total * 100d);
            }
        }

        [DataMember]
        public UInt64 FileHandle { get; set; }

        [DataMember]
        public UInt64 PublishedId { get; set; }

        public string LogDump()
        {
            return string.Format("[Total]={0}, [Done]={1}, [FileHandle]={2}, [PublishedId]={3}", Total, Done, FileHandle, PublishedId);
        }
    };
}
