/*
 * Keeps a list of preview image cache entries, persisted with protobuf-net in a file under a
 * caller-supplied directory. Load must run before Add, the Find methods or RemoveItem, since only
 * Load creates the list, either from the file or empty when none exists. Lookups match entries by
 * preview file handle, and the OrCreate variants append a new entry when none matches. Removing an
 * entry also tries to delete its image file and containing directory, logging rather than throwing
 * on failure.
 */
using log4net;
using ProtoBuf;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using Utils;

namespace Publisher
{
    internal class PreviewImageCache
    {
        private static readonly ILog Logger = LogManager.GetLogger("PreviewImageCache");
        public static readonly string PrevImagesCacheFile = "PreviewImages.meta";
        /// <summary>
        /// CacheItems wraps this same list, so entries added through Add or FindByIdOrCreate show
        /// up there without rebuilding the wrapper.
        /// </summary>
        private List<PreviewImageCacheItem> _items;

        public ReadOnlyCollection<PreviewImageCacheItem> CacheItems { get; private set; }

        public void Load(string path)
        {
            // Plain concatenation, so path needs a trailing separator: "C:\cache\" gives
            // "C:\cache\PreviewImages.meta", while "C:\cache" gives "C:\cachePreviewImages.meta".
            var filepath = path + PrevImagesCacheFile;
            if (!File.Exists(filepath))
            {
                _items = new List<PreviewImageCacheItem>();
                CacheItems = new ReadOnlyCollection<PreviewImageCacheItem>(_items);
                Logger.WarnFormat("File does not exist. Fisrt run? [filename]={0}", filepath);
                return;
            }
            using (var file = File.OpenRead(filepath))
            {
                _items = Serializer.Deserialize<List<PreviewImageCacheItem>>(file);
                CacheItems = new ReadOnlyCollection<PreviewImageCacheItem>(_items);
            }
        }

        public void Save(string path)
        {
            var filepath = path + PrevImagesCacheFile;
            var dir = Path.GetDirectoryName(filepath);
            if (dir != null)
            {
                // Creating the directory first lets Save work even when the target directory does
                // not exist yet.
                Directory.CreateDirectory(dir);
            }
            using (var file = File.Create(filepath))
            {
                Serializer.Serialize(file, _items);
            }
        }

        public void Add(PreviewImageCacheItem item)
        {
            _items.Add(item);
        }

        public PreviewImageCacheItem FindById(ulong handle)
        {
            // Linear search returning the first match or null; handles are not checked for
            // uniqueness when entries are added.
            return _items.FirstOrDefault(t => t.PrevFileHandle == handle);
        }

        public PreviewImageCacheItem FindByIdOrCreate(ulong handle, Func<PreviewImageCacheItem> generator)
        {
            var val = FindById(handle);
            if (val == null)
            {
                // The generator is called only when no entry has this handle, and its result is
                // added as is, without checking its own handle.
                val = generator();
                _items.Add(val);
            }
            return val;
        }

        [NotNull]
        public PreviewImageCacheItem FindByIdOrCreate(ulong handle)
        {
            var val = FindById(handle);
            if (val == null)
            {
                val = new PreviewImageCacheItem { PrevFileHandle = handle };
                _items.Add(val);
            }
            return val;
        }

        public void RemoveItem(PreviewImageCacheItem item)
        {
            // Throws when the item is not in the list, before any file deletion is attempted.
            if (!_items.RemoveAndFill(item))
                throw new ArgumentException(String.Format("Item not present in collection. Item={0}", item.Dump()), "item");

            if (string.IsNullOrEmpty(item.ImagePath))
                return;

            var filename = item.ImagePath;
            try
            {
                if (File.Exists(filename))
                {
                    File.Delete(filename);
                }
                var dir = Path.GetDirectoryName(filename);
                if (dir != null)
                {
                    // Directory.Delete without recursion throws if the directory still holds
                    // files; that lands in the catch and is only logged.
                    Directory.Delete(dir);
                }
            }
            catch (Exception e)
            {
                var exception = e as IOException;
                // This HResult gets an extra warning naming the file, which the message calls
                // locked; every exception is then logged as an error.
                if (exception != null && exception.HResult == -2147024864)
                {
                    Logger.WarnFormat("File {0} locked", filename);
                }
                Logger.Error(e);
            }
        }
    }
}
