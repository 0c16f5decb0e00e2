using System;
using System.Security.Principal;
using LibCommon.Extension_methods;
using static LibCommon.Logger;

namespace Launcher.Helpers
{
    internal class Windows
    {
        /// <summary>
        /// Only paths that exist as a directory or a file are opened; anything else is logged as an
        /// error and ignored.
        /// </summary>
        internal static void ViewInExplorer(string path)
        {
            if (path.IsDirectory() || path.IsFile())
                LibCommon.Helpers.FileSystem.ViewInExplorer(path);
            else
                Log.Error($"Cannot view in explorer: Not a directory nor a file - {path}");
        }

        /// <summary>
        /// A Windows startup entry identified by Key. Path and Args are used only when the entry is
        /// added.
        /// </summary>
        internal class StartUpItem
        {
            public string Key      { get; private set; }
            public string Path     { get; private set; }
            public string Args     { get; private set; }
            internal bool IsStartUpItem => LibCommon.Helpers.Windows.IsStartUpItem(Key);

            internal StartUpItem(string key, string path, string args)
            {
                Key = key;
                Path = path;
                Args = args;
            }

            /// <summary>
            /// Returns true when the entry is gone afterwards. An entry that was never registered,
            /// or a removal that throws, also counts as true.
            /// </summary>
            internal bool Remove()
            {
                if (!IsStartUpItem) return true;
                try
                {
                    LibCommon.Helpers.Windows.RemoveStartUpItem(Key);
                }
                catch (Exception)
                {
                    return true;
                }

                // Registration is queried again so the result reflects the real state after
                // removal.
                return !IsStartUpItem;
            }

            /// <summary>
            /// The result is whether the entry is registered after the call, not whether the call
            /// itself succeeded.
            /// </summary>
            internal bool Add()
            {
                LibCommon.Helpers.Windows.AddStartUpItem(Key, Path, Args);
                return IsStartUpItem;
            }

        }
    }
}
