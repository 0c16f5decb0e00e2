/*
 * Returns the first exception of the requested type found along ex and its InnerException chain,
 * ex itself included, or null when none matches.
 */
using System;

namespace PublisherCmd
{
    static class ExceptionHelper
    {
        public static TException FindInnerRecursive<TException>(this Exception ex) where TException : Exception
        {
            while (ex != null)
            {
                if (ex is TException)
                {
                    return (TException)ex;
                }
                ex = ex.InnerException;
            }
            return null;
        }

    }
}
