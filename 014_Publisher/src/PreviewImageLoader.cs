using System;
using System.Collections.Generic;
using System.IO;
using SteamLayerWrap;

namespace Publisher
{
    /// <summary>
    /// Shows the published preview image of an item.
    /// </summary>
    public interface IPreviewImageLoader
    {
        /// <summary>
        /// Sets the item's published preview: at once when it is cached, else once it is downloaded.
        /// </summary>
        void Load(WorkshopItemViewModel item, ulong previewHandle);

        void Save();
    }

    /// <summary>
    /// Keeps the preview images of the user's items in a folder, listed in PreviewImageCache by
    /// their handle, and downloads through Steam the ones it lacks.
    /// </summary>
    internal class PreviewImageLoader : IPreviewImageLoader
    {
        private readonly ISteamOperations _steam;
        private readonly string _folder;
        private readonly PreviewImageCache _cache = new PreviewImageCache();
        private readonly Dictionary<ulong, List<WorkshopItemViewModel>> _waiting = new Dictionary<ulong, List<WorkshopItemViewModel>>();

        /// <summary>
        /// The folder is %LOCALAPPDATA%\Publisher\PreviewImages.
        /// </summary>
        public PreviewImageLoader(ISteamOperations steam)
        {
            _steam = steam;
            _folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Publisher", "PreviewImages") + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(_folder);
            _cache.Load(_folder);
            _steam.FileCopyComplete += OnDownloaded;
        }

        public void Load(WorkshopItemViewModel item, ulong previewHandle)
        {
            if (previewHandle == 0)
            {
                return;
            }

            var entry = _cache.FindByIdOrCreate(previewHandle);
            if (!entry.PublishedIds.Contains(item.PublishedId))
            {
                entry.PublishedIds.Add(item.PublishedId);
            }

            if (entry.ImagePath != null)
            {
                item.PublishedPreviewPath = entry.ImagePath;
                return;
            }

            List<WorkshopItemViewModel> waiting;
            if (!_waiting.TryGetValue(previewHandle, out waiting))
            {
                _waiting[previewHandle] = waiting = new List<WorkshopItemViewModel>();
            }

            waiting.Add(item);
            if (!entry.IsDownloading)
            {
                _steam.DownloadPreviewImages(_folder, new[] { entry });
            }
        }

        public void Save()
        {
            _cache.Save(_folder);
        }

        private void OnDownloaded(object sender, FileDownloadAndCopyArg e)
        {
            var entry = _cache.FindById(e.FileHandle);
            if (entry == null)
            {
                return;
            }

            entry.IsDownloading = false;
            entry.ImagePath = e.Destination;
            List<WorkshopItemViewModel> waiting;
            if (entry.ImagePath != null && _waiting.TryGetValue(e.FileHandle, out waiting))
            {
                _waiting.Remove(e.FileHandle);
                waiting.ForEach(item => item.PublishedPreviewPath = entry.ImagePath);
            }
        }
    }
}
