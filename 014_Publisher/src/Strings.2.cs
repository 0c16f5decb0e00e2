/*
 * Exposes application-wide WPF resources as typed, read-only string properties. Each property is a
 * one-line lookup whose key matches the property name exactly, for example MsgBox_ErrorCaption
 * reads Resources["MsgBox_ErrorCaption"]. Nothing is cached, so every access reads the current
 * Application resources again, and any change to those dictionaries shows up on the next read.
 */
using System.Windows;
using SharedResources;

namespace Publisher
{
    public static class Strings
    {
        /// <summary>
        /// When adding a property, pass a key identical to its name and define a string resource
        /// under that key. A resource of another type makes the cast in the getter throw
        /// InvalidCastException.
        /// </summary>
        public static string MsgBox_UpdateChangedItem { get { return (string)GetResource("MsgBox_UpdateChangedItem"); } }
        public static string MsgBox_QuestionCaption { get { return (string)GetResource("MsgBox_QuestionCaption"); } }
        public static string UnpublishedItemTitle { get { return (string)GetResource("UnpublishedItemTitle"); } }
        public static string MsgBox_InfoCaption { get { return (string)GetResource("MsgBox_InfoCaption"); } }
        public static string MsgBox_ErrorCaption { get { return (string)GetResource("MsgBox_ErrorCaption"); } }
        public static string ItemDeletionSuccess { get { return (string)GetResource("ItemDeletionSuccess"); } }
        public static string MsgBox_ItemDeletionText { get { return (string)GetResource("MsgBox_ItemDeletionText"); } }
        public static string MsgBox_LicenseAgreement { get { return (string)GetResource("MsgBox_LicenseAgreement"); } }
        public static string MsgBox_NoFileSelected { get { return (string)GetResource("MsgBox_NoFileSelected"); } }
        public static string MsgBox_EmptyName { get { return (string)GetResource("MsgBox_EmptyName"); } }
        public static string MsgBox_SteamOffline_Caption { get { return (string)GetResource("MsgBox_SteamOffline_Caption"); } }
        public static string MsgBox_SteamOffline_Body { get { return (string)GetResource("MsgBox_SteamOffline_Body"); } }
        public static string MsgBox_NoSteam_Caption { get { return (string)GetResource("MsgBox_NoSteam_Caption"); } }
        public static string MsgBox_NoSteam_Body{ get { return (string)GetResource("MsgBox_NoSteam_Body"); } }
        public static string MsgBox_InvalidFileSelected_Body { get { return (string)GetResource("MsgBox_InvalidFileSelected_Body"); } }
        public static string MsgBox_InvalidFileSelected_Caption { get { return (string)GetResource("MsgBox_InvalidFileSelected_Caption"); } }
        public static string MsgBox_ExclusiveModsSim_Body { get { return (string)GetResource("MsgBox_ExclusiveModsSim_Body"); } }
        public static string MsgBox_ExclusiveModsSim_Caption { get { return (string)GetResource("MsgBox_ExclusiveModsSim_Caption"); } }
        public static string MsgBox_DoYouWantUpdateMod_Body { get { return (string)GetResource("MsgBox_DoYouWantUpdateMod_Body"); } }
        public static string MsgBox_DoYouWantUpdateMod_Caption { get { return (string)GetResource("MsgBox_DoYouWantUpdateMod_Caption"); } }
        public static string MsgBox_InvalidFile_Body { get { return (string)GetResource("MsgBox_InvalidFile_Body"); } }
        public static string MsgBox_InvalidFile_Caption { get { return (string)GetResource("MsgBox_InvalidFile_Caption"); } }
        public static string EmptyDescriptionMetaText { get { return (string)GetResource("EmptyDescriptionMetaText"); } }
        public static string EmptyChangeNotesMetaText { get { return (string)GetResource("EmptyChangeNotesMetaText"); } }
        /// <summary>
        /// The MissingPrerequirements group and the VcRedist names are read by App while it builds
        /// the missing-runtime dialog.
        /// </summary>
        public static string MissingPrerequirements_Caption { get { return (string)GetResource("MissingPrerequirements_Caption"); } }
        public static string MissingPrerequirements_Body_BeforeList { get { return (string)GetResource("MissingPrerequirements_Body_BeforeList"); } }
        public static string VcRedist2010X86 { get { return (string)GetResource("VcRedist2010X86"); } }
        public static string VcRedist2012X86 { get { return (string)GetResource("VcRedist2012X86"); } }
        public static string VcRedist2013X86 { get { return (string)GetResource("VcRedist2013X86"); } }
        /// <summary>
        /// App uses this text as a string.Format pattern, with the troubleshooting address as the
        /// first argument. The resource therefore has to stay a valid format string.
        /// </summary>
        public static string MissingPrerequirements_Body_AfterList { get { return (string)GetResource("MissingPrerequirements_Body_AfterList"); } }
        public static string AddFolderDialogTitle{ get { return (string) GetResource("AddFolderDialogTitle"); } }
        public static string AddFileDialogTitle { get { return (string) GetResource("AddFileDialogTitle"); } }
        public static string SelectPreviewImageDialogTitle { get { return (string)GetResource("SelectPreviewImageDialogTitle"); } }
        public static string ModTagNoPBO { get { return (string)GetResource("ModTagNoPBO"); } }
        public static string NoModTagPBO { get { return (string)GetResource("NoModTagPBO"); } }
        public static string NoAddonsDir { get { return (string)GetResource("NoAddonsDir"); } }
        public static string PBONotUnderAddons { get { return (string)GetResource("PBONotUnderAddons"); } }
        public static string AddonsDirNotInRoot { get { return (string)GetResource("AddonsDirNotInRoot"); } }
        public static string ContentCopy { get { return (string)GetResource("ContentCopy"); } }
        public static string PublishItemToWorkshop { get { return (string)GetResource("PublishItemToWorkshop"); } }
        public static string Progress_CopingToTemp { get { return (string)GetResource("Progress_CopingToTemp"); } }

        /// <summary>
        /// This is the single lookup path for every property above. It returns the raw resource
        /// object and leaves the cast to string to the caller.
        /// </summary>
        private static object GetResource(string resourceKey)
        {
            // Without an Application instance, each property returns empty text instead of
            // throwing.
            if (Application.Current == null) return "";
            // The ResourceDictionary indexer also searches merged dictionaries. A key that is not
            // found gives null, so the property then returns null rather than empty text.
            return Application.Current.Resources[resourceKey];
        }
    }
}
