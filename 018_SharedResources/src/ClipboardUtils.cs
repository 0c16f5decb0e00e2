using System;
using System.Windows;
using log4net;

namespace SharedResources
{
    /// <summary>
    /// Clipboard access that never throws: the clipboard may be held by another program.
    /// </summary>
    public static class ClipboardUtils
    {
        private static readonly ILog Logger = LogManager.GetLogger(typeof(ClipboardUtils));

        public static bool SetTextToClipboardSafe(string text)
        {
            try
            {
                Clipboard.SetText(text ?? string.Empty);
                return true;
            }
            catch (Exception exc)
            {
                Logger.Warn("Could not copy to the clipboard", exc);
                return false;
            }
        }
    }
}
