/*
 * Wraps each element of a native file info list into a managed list.
 */
using System.Collections.Generic;

namespace SteamLayerWrap
{
	class SteamFileInfoArrayHelper
	{
		public static unsafe List<SteamFileInfoWrap> Transform(NativeFileInfoList* list)
		{
			// Reads the count as an int at byte offset 12; the item array pointer is at offset 8.
			int count = *(int*)((byte*)list + 12);
			var n = new List<SteamFileInfoWrap>(count);
			SteamFileInfo* items = *(SteamFileInfo**)((byte*)list + 8);
			for (int i = 0; i < count; i++)
			{
				n.Add(new SteamFileInfoWrap(items + i));
			}
			
			return n;
		}
	}
}
