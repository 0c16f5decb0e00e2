/*
 * Adds Concat for arrays. It returns an array holding x's elements followed by y's, and throws
 * ArgumentNullException when either argument is null.
 */
using System;

namespace LibCommon.Extension_methods
{
    public static class ArrayExtensionMethods
    {
        public static T[] Concat<T>(this T[] x, T[] y)
        {
            if (x == null) throw new ArgumentNullException("x");
            if (y == null) throw new ArgumentNullException("y");
            int oldLen = x.Length;
            Array.Resize<T>(ref x, x.Length + y.Length);
            Array.Copy(y, 0, x, oldLen, y.Length);
            return x;
        }
    }
}
