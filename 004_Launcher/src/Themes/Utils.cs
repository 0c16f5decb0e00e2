using System.Windows.Forms;
using LibCommon.Extension_methods;
using LibCommon.Logger;
using LibCommon.Scraper;

namespace Launcher.Themes
{
    /// <summary>
    /// Base class for Generic; it declares no members of its own.
    /// </summary>
    internal class Utils
    {
    }
}
