/*
 * Declares an internal class Utils with no members, the base class of Generic.
 */
using System.Windows.Forms;
using LibCommon.Extension_methods;
using static LibCommon.Logger;

namespace Launcher.Themes
{
    internal class Utils
    {
    }
}
