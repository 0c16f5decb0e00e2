using System;
using System.Collections.Generic;

namespace LibCommon.Extension_methods
{
    public static class EnumerableExtensionMethods
    {
        public static void ForEach<T>(this IEnumerable<T> items, Action<T> action)
        {
            foreach (var item in items)
                action(item);
        }

        public static bool IsNullOrEmpty<T>(this T[] value)
        {
            return value == null || value.Length == 0;
        }
    }
}
