/*
 * Typed accessors for localized text held in the running application's resource dictionary. Each
 * property looks up its key in Application.Current.Resources on every read and casts the result to
 * string. A missing key therefore yields null, a non-string entry throws InvalidCastException, and
 * reading before an Application exists fails.
 */
using System.Windows;

namespace AddonBuilder
{
    public static class Strings
    {
        public static string EmptyAuthorName
        {
            get { return (string) GetResource("EmptyAuthorName"); }
        }

        public static string CancelBtnText
        {
            get { return (string) GetResource("CancelBtnText"); }
        }

        public static string PackBtnText
        {
            get { return (string) GetResource("PackBtnText"); }
        }

        public static string StatusReadyText
        {
            get { return (string) GetResource("StatusReadyText"); }
        }

        public static string KeepExistingAuthor
        {
            get { return (string) GetResource("KeepExistingAuthor"); }
        }

        public static string OverwriteAuthor
        {
            get { return (string) GetResource("OverwriteAuthor"); }
        }

        public static string MissingPrerequirements_Caption
        {
            get { return (string) GetResource("MissingPrerequirements_Caption"); }
        }

        public static string MissingPrerequirements_Body_BeforeList
        {
            get { return (string) GetResource("MissingPrerequirements_Body_BeforeList"); }
        }

        public static string VcRedist2010X86
        {
            get { return (string) GetResource("VcRedist2010X86"); }
        }

        public static string VcRedist2012X86
        {
            get { return (string) GetResource("VcRedist2012X86"); }
        }

        public static string VcRedist2013X86
        {
            get { return (string) GetResource("VcRedist2013X86"); }
        }

        /// <summary>
        /// App.CheckPrerequirementsUI passes this through string.Format with the troubleshooting
        /// address as its only argument.
        /// </summary>
        public static string MissingPrerequirements_Body_AfterList
        {
            get { return (string) GetResource("MissingPrerequirements_Body_AfterList"); }
        }

        /// <summary>
        /// Only the application-level dictionary is searched, not any window's or control's
        /// resources.
        /// </summary>
        private static object GetResource(string resourceKey)
        {
            return Application.Current.Resources[resourceKey];
        }
    }
}
