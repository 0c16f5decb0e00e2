/*
 * Exposes string resources from the running WPF application's resource dictionary as static
 * properties, so code outside XAML can fetch text by name. Every property passes a fixed key to
 * GetResource and casts the result to string. Nothing is cached, so each read goes back to
 * Application.Current.Resources and sees whatever dictionaries are merged in at that moment.
 * Without a running Application, every property returns an empty string.
 */
namespace Publisher
{
    using System.Windows;

    public static class Strings
    {
        /// <summary>
        /// Every property below follows this pattern. Its key literal matches the property name and
        /// must match an x:Key in the application resources. A key that is not found yields null,
        /// not an exception. A key whose resource is not a string makes the cast throw
        /// InvalidCastException.
        /// </summary>
        public static string MsgBox_UpdateChangedItem
        {
            get
            {
                return (string)GetResource("MsgBox_UpdateChangedItem");
            }
        }

        public static string MsgBox_QuestionCaption
        {
            get
            {
                return (string)GetResource("MsgBox_QuestionCaption");
            }
        }

        public static string UnpublishedItemTitle
        {
            get
            {
                return (string)GetResource("UnpublishedItemTitle");
            }
        }

        public static string MsgBox_InfoCaption
        {
            get
            {
                return (string)GetResource("MsgBox_InfoCaption");
            }
        }

        public static string MsgBox_ErrorCaption
        {
            get
            {
                return (string)GetResource("MsgBox_ErrorCaption");
            }
        }

        public static string ItemDeletionSuccess
        {
            get
            {
                return (string)GetResource("ItemDeletionSuccess");
            }
        }

        public static string MsgBox_ItemDeletionText
        {
            get
            {
                return (string)GetResource("MsgBox_ItemDeletionText");
            }
        }

        public static string MsgBox_LicenseAgreement
        {
            get
            {
                return (string)GetResource("MsgBox_LicenseAgreement");
            }
        }

        public static string MsgBox_NoFileSelected
        {
            get
            {
                return (string)GetResource("MsgBox_NoFileSelected");
            }
        }

        public static string MsgBox_EmptyName
        {
            get
            {
                return (string)GetResource("MsgBox_EmptyName");
            }
        }

        /// <summary>
        /// Caption and body come from separate keys, so either can be missing on its own. One
        /// getter returning null while its partner succeeds does not throw.
        /// </summary>
        public static string MsgBox_SteamOffline_Caption
        {
            get
            {
                return (string)GetResource("MsgBox_SteamOffline_Caption");
            }
        }

        public static string MsgBox_SteamOffline_Body
        {
            get
            {
                return (string)GetResource("MsgBox_SteamOffline_Body");
            }
        }

        public static string MsgBox_NoSteam_Caption
        {
            get
            {
                return (string)GetResource("MsgBox_NoSteam_Caption");
            }
        }

        public static string MsgBox_NoSteam_Body
        {
            get
            {
                return (string)GetResource("MsgBox_NoSteam_Body");
            }
        }

        public static string MsgBox_InvalidFileSelected_Body
        {
            get
            {
                return (string)GetResource("MsgBox_InvalidFileSelected_Body");
            }
        }

        public static string MsgBox_InvalidFileSelected_Caption
        {
            get
            {
                return (string)GetResource("MsgBox_InvalidFileSelected_Caption");
            }
        }

        public static string MsgBox_ExclusiveModsSim_Body
        {
            get
            {
                return (string)GetResource("MsgBox_ExclusiveModsSim_Body");
            }
        }

        public static string MsgBox_ExclusiveModsSim_Caption
        {
            get
            {
                return (string)GetResource("MsgBox_ExclusiveModsSim_Caption");
            }
        }

        public static string MsgBox_DoYouWantUpdateMod_Body
        {
            get
            {
                return (string)GetResource("MsgBox_DoYouWantUpdateMod_Body");
            }
        }

        public static string MsgBox_DoYouWantUpdateMod_Caption
        {
            get
            {
                return (string)GetResource("MsgBox_DoYouWantUpdateMod_Caption");
            }
        }

        public static string MsgBox_InvalidFile_Body
        {
            get
            {
                return (string)GetResource("MsgBox_InvalidFile_Body");
            }
        }

        public static string MsgBox_InvalidFile_Caption
        {
            get
            {
                return (string)GetResource("MsgBox_InvalidFile_Caption");
            }
        }


        /// <summary>
        /// Read on every access like the rest, so a caller that stores the result keeps the text
        /// current at that moment and will not see later resource changes.
        /// </summary>
        public static string EmptyDescriptionMetaText
        {
            get
            {
                return (string)GetResource("EmptyDescriptionMetaText");
            }
        }

        public static string EmptyChangeNotesMetaText
        {
            get
            {
                return (string)GetResource("EmptyChangeNotesMetaText");
            }
        }

        public static string MissingPrerequirements_Caption
        {
            get
            {
                return (string)GetResource("MissingPrerequirements_Caption");
            }
        }

        /// <summary>
        /// BeforeList and AfterList are two separate entries with no list text of their own.
        /// Whatever goes between them has to be put together by the caller.
        /// </summary>
        public static string MissingPrerequirements_Body_BeforeList
        {
            get
            {
                return (string)GetResource("MissingPrerequirements_Body_BeforeList");
            }
        }

        /// <summary>
        /// Each of these three keys is looked up on its own and returns null when absent,
        /// independently of the other two.
        /// </summary>
        public static string VcRedist2010X86
        {
            get
            {
                return (string)GetResource("VcRedist2010X86");
            }
        }

        public static string VcRedist2012X86
        {
            get
            {
                return (string)GetResource("VcRedist2012X86");
            }
        }

        public static string VcRedist2013X86
        {
            get
            {
                return (string)GetResource("VcRedist2013X86");
            }
        }

        public static string MissingPrerequirements_Body_AfterList
        {
            get
            {
                return (string)GetResource("MissingPrerequirements_Body_AfterList");
            }
        }

        public static string AddFolderDialogTitle
        {
            get
            {
                return (string)GetResource("AddFolderDialogTitle");
            }
        }

        public static string AddFileDialogTitle
        {
            get
            {
                return (string)GetResource("AddFileDialogTitle");
            }
        }

        public static string SelectPreviewImageDialogTitle
        {
            get
            {
                return (string)GetResource("SelectPreviewImageDialogTitle");
            }
        }

        /// <summary>
        /// ModTagNoPBO and NoModTagPBO are distinct keys that differ only in word order. Swapping
        /// the two getters would return each other's resource without any error.
        /// </summary>
        public static string ModTagNoPBO
        {
            get
            {
                return (string)GetResource("ModTagNoPBO");
            }
        }

        public static string NoModTagPBO
        {
            get
            {
                return (string)GetResource("NoModTagPBO");
            }
        }

        public static string NoAddonsDir
        {
            get
            {
                return (string)GetResource("NoAddonsDir");
            }
        }

        public static string PBONotUnderAddons
        {
            get
            {
                return (string)GetResource("PBONotUnderAddons");
            }
        }

        public static string AddonsDirNotInRoot
        {
            get
            {
                return (string)GetResource("AddonsDirNotInRoot");
            }
        }

        public static string ContentCopy
        {
            get
            {
                return (string)GetResource("ContentCopy");
            }
        }

        public static string PublishItemToWorkshop
        {
            get
            {
                return (string)GetResource("PublishItemToWorkshop");
            }
        }

        /// <summary>
        /// The key text is used exactly as written, so the resource entry must carry this same
        /// spelling or the getter returns null.
        /// </summary>
        public static string Progress_CopingToTemp
        {
            get
            {
                return (string)GetResource("Progress_CopingToTemp");
            }
        }

        
        /// <summary>
        /// Returns string resource placed in Resources.xaml
        /// </summary>
        /// <param name="resourceKey">
        /// The resource Key.
        /// </param>
        /// <returns>
        /// The <see cref="string"/>.
        /// </returns>
        private static object GetResource(string resourceKey)
        {
            // Application.Current is null when no WPF Application object exists in the process,
            // such as a host that never creates one. Returning an empty string there keeps every
            // getter from failing or handing back null.
            if (Application.Current == null)
            {
                return "";
            }

            // The ResourceDictionary indexer searches this dictionary and its merged dictionaries.
            // A missing key returns null rather than throwing, and that null flows out through the
            // property's cast unchanged.
            return Application.Current.Resources[resourceKey];
        }
    }
}
