using System.Collections.Generic;

namespace Utils
{
    public static class ListExtensions
    {
        /// <summary>
        /// Removes the item and fills its place with the last item of the list, so nothing after it
        /// moves (the order of the list is not kept). False when the list does not hold the item.
        /// </summary>
        public static bool RemoveAndFill<T>(this List<T> list, T item)
        {
            var index = list.IndexOf(item);
            if (index < 0)
            {
                return false;
            }

            var last = list.Count - 1;
            list[index] = list[last];
            list.RemoveAt(last);
            return true;
        }
    }
}
