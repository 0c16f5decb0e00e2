/*
 * Wraps a native file downloader. StartDownload, CancelDownload and Simulate each pass the stored
 * Steam.FileDownloader pointer and their arguments to Module1. Five events report download
 * completion, failure and progress, and copy completion and failure, each delivered through its
 * raise_ method. Five adapter objects are held alongside the events, and Dispose releases all of
 * them in nested try/finally blocks so that one throwing does not skip the rest. The top-level
 * NativeDownloader struct supplies the native release hook.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using UtilsCLI;
using log4net;

[StructLayout(LayoutKind.Sequential, Size = 4), NativeCppClass]
public struct NativeDownloader
{
    /// <summary>
    /// Hands the pointer straight to Module1.ReleaseNativeDownloader, with no null check on this
    /// side.
    /// </summary>
    public static unsafe void ReleaseDownloader(NativeDownloader* downloader)
    {
        Module1.ReleaseNativeDownloader(downloader);
    }
}

namespace SteamLayerWrap
{
    public class FileDownloaderWrap : IDisposable
    {
        /// <summary>
        /// One static logger is shared by every instance and named after this class.
        /// </summary>
        private static ILog _logger = LogManager.GetLogger("FileDownloaderWrap");

        public event EventHandler<FileDownloadAndCopyArg> CopyComplete;
        public event EventHandler<FileDownloadAndCopyArg> CopyFailed;
        public event EventHandler<FileDownloadArg> DownloadComplete;
        public event EventHandler<FileDownloadArg> DownloadFailed;
        public event EventHandler<DownloadProgressArg> DownloadProgressChanged;
        /// <summary>
        /// Five adapters, grouped by type with the events: two DownloadEventAdapter, one
        /// DownloadProgressAdapter and two CopyEventAdapter. None of them is released except in
        /// Dispose(true).
        /// </summary>
        private readonly DownloadEventAdapter _downloadComplete;
        private readonly DownloadEventAdapter _downloadFailed;
        private readonly DownloadProgressAdapter _downloadProgressChanged;
        private readonly CopyEventAdapter _copyCompleted;
        private readonly CopyEventAdapter _copyFailed;
        /// <summary>
        /// Native downloader pointer. Each public operation copies it into a local and passes it to
        /// Module1 without checking it for null.
        /// </summary>
        private unsafe Steam.FileDownloader* _fileDownloader;

        /// <summary>
        /// Native callback shapes: completion or failure with an info handle, progress with a
        /// Steam.DownloadProgress value, and a bare signal carrying only the downloader.
        /// </summary>
        private unsafe delegate void DownloadAndCopyDelegate(NativeDownloader* downloader, NativeHandle* info);

        private unsafe delegate void DownloadProgressDelegate(NativeDownloader* downloader, Steam.DownloadProgress progress);

        private unsafe delegate void DownloadSignalDelegate(NativeDownloader* downloader);

        protected void raise_CopyComplete(System.Object sender, FileDownloadAndCopyArg e)
        {
            // Copying the delegate into a local avoids a race with unsubscribing between the null
            // check and the call; the other raise_ methods follow the same pattern.
            EventHandler<FileDownloadAndCopyArg> handler = CopyComplete;
            if (handler != null)
            {
                handler(sender, e);
            }
        }

        protected void raise_CopyFailed(System.Object sender, FileDownloadAndCopyArg e)
        {
            EventHandler<FileDownloadAndCopyArg> handler = CopyFailed;
            if (handler != null)
            {
                handler(sender, e);
            }
        }

        protected void raise_DownloadComplete(System.Object sender, FileDownloadArg e)
        {
            EventHandler<FileDownloadArg> handler = DownloadComplete;
            if (handler != null)
            {
                handler(sender, e);
            }
        }

        protected void raise_DownloadFailed(System.Object sender, FileDownloadArg e)
        {
            EventHandler<FileDownloadArg> handler = DownloadFailed;
            if (handler != null)
            {
                handler(sender, e);
            }
        }

        protected void raise_DownloadProgressChanged(System.Object sender, DownloadProgressArg e)
        {
            EventHandler<DownloadProgressArg> handler = DownloadProgressChanged;
            if (handler != null)
            {
                handler(sender, e);
            }
        }

        /// <summary>
        /// Both ids are forwarded unchanged, and nothing validates them on the managed side.
        /// </summary>
        public unsafe void StartDownload(UInt64 handle, UInt64 publishedId)
        {
            Steam.FileDownloader* native = _fileDownloader;
            Module1.FileDownloaderStartDownload(native, handle, publishedId);
        }

        /// <summary>
        /// Only the file handle is passed here, unlike StartDownload, which also takes publishedId.
        /// </summary>
        public unsafe void CancelDownload(UInt64 handle)
        {
            Steam.FileDownloader* native = _fileDownloader;
            Module1.FileDownloaderCancelDownload(native, handle);
        }

        public unsafe void Simulate()
        {
            Steam.FileDownloader* native = _fileDownloader;
            Module1.FileDownloaderSimulate(native);
        }

        public void ResetDownloads()
        {
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                try
                {
                    // Release order is copy failed, copy completed, progress, download failed,
                    // then download completed. Each later adapter sits in a finally, so it is
                    // still disposed if an earlier Dispose throws.
                    _copyFailed.Dispose();
                }
                finally
                {
                    try
                    {
                        _copyCompleted.Dispose();
                    }
                    finally
                    {
                        try
                        {
                            _downloadProgressChanged.Dispose();
                        }
                        finally
                        {
                            try
                            {
                                _downloadFailed.Dispose();
                            }
                            finally
                            {
                                _downloadComplete.Dispose();
                            }
                        }
                    }
                }
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
