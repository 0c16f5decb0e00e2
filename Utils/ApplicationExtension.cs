using System;
using System.Reflection;
using System.Windows;

namespace Utils
{
    public static class ApplicationExtension
    {
        /// <summary>
        /// Version of the program that was started (the entry assembly), else of this library.
        /// </summary>
        public static Version GetVersion()
        {
            return (Assembly.GetEntryAssembly() ?? typeof(ApplicationExtension).Assembly).GetName().Version;
        }

        /// <summary>
        /// Version of the assembly that holds the application's class.
        /// </summary>
        public static Version GetVersion(this Application application)
        {
            return application.GetType().Assembly.GetName().Version;
        }
    }
}
