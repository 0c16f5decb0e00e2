/*
 * Mirrors a native SteamFileInfo record for a published file as settable managed properties,
 * keeping the native record in a SteamFileInfoHandle that it disposes. IsLegacyItem and GetNative
 * read through that handle. Dump serializes the properties to a string for logs, and
 * ConvertKeyValueStore walks the native key/value vector into KeyValueStore, which is marked
 * XmlIgnore.
 */
using System;
using System.Collections.Generic;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using System.Xml.Serialization;
using UtilsCLI;

namespace SteamLayerWrap
{
    public class SteamFileInfoWrap : IDisposable
    {
       readonly SteamFileInfoHandle _info;

        public UInt64 FileHandle { get; set; }
        public string Filename { get; set; }
        public UInt64 FileSize { get; set; }
        public UInt64 PrevfileHandle { get; set; }
        public string Title { get; set; }
        public string Description { get; set; }
        public List<string> Tags { get; set; }
        public Int32 Visibility { get; set; }
        public UInt64 PublishedId { get; set; }
        public UInt32 CreatorAppId { get; set; }
        public string Author { get; set; }
        public UInt64 AuthorId { get; set; }
        public UInt32 TimeUpdated { get; set; }
        public UInt32 TimeCreated { get; set; }
        public byte[] Metadata { get; set; }
        public unsafe bool IsLegacyItem
        {
            get
            {
                // With no native record held, this reports false instead of letting
                // op_PointerDereference throw its NullReferenceException.
                if (_info.op_LogicalNot())
                {
                    return false;
                }

                return Module1.IsLegacyItem(SteamFileInfoHandle.op_PointerDereference(_info));
            }
        }
        public SteamFileStatisticsWrap Statistics { get; set; }
        public List<UInt64> ChildrenIds { get; set; }

        [XmlIgnore]
        public List<KeyValuePair<string, string> > KeyValueStore { get; set; }

        /// <summary>
        /// Returns the raw pointer, which can be null; unlike op_PointerDereference, it doesn't
        /// throw.
        /// </summary>
        public unsafe SteamFileInfo* GetNative()
        {
            return _info.GetPointer();
        }


        // Dumps the file info for logging
        public string Dump()
        {
            return Utils.SerializeUtils.SerializeToString(this);
        }


        private unsafe void ConvertKeyValueStore(SteamFileInfo *info)
        {
            // Reads a pointer to the first pair at byte offset 172 of the native record and a pair
            // count at offset 176; each pair is 8 bytes, made of two 4-byte string handles. For a
            // count of 3, vecEnd lies 24 bytes past vec, and the loop runs three times.
            StringStringPair* vec = (StringStringPair*)(*(int*)((byte*)info + 172));
            StringStringPair* vecEnd = (StringStringPair*)((byte*)vec + *(int*)((byte*)info + 176) * 8);
            for (StringStringPair* i = vec; i != vecEnd; i = (StringStringPair*)((byte*)i + 8))
            {
                // The key comes from the pair's first 4 bytes and the value from the next 4. Pairs
                // are appended in native order, and KeyValueStore must already hold a list, or Add
                // throws.
                KeyValuePair<string, string> item = new KeyValuePair<string, string>(Helpers.CharToString((NativeHandle*)i),
                    Helpers.CharToString((NativeHandle*)((byte*)i + 4)));
                KeyValueStore.Add(item);
            }
        }

        public void ClearState()
        {
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                try
                {
                }
                finally
                {
                    // Releases the native record only on an explicit Dispose; the finally keeps
                    // the release running even if the try body throws.
                    _info.Dispose();
                }
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    };
}
