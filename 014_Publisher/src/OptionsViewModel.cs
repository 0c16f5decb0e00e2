/*
 * Edits the publisher options (temp directory, open-after-publish, Steam client use, signature
 * inclusion) and keeps them in step with the application settings. The constructor attaches
 * validation and the save command, then loads the current settings into the bound properties.
 * Running the save command writes every property back to the settings store, persists it, and
 * raises CloseRequested so the owning window can react.
 */
using System;
using System.Windows;
using System.Windows.Input;
using Publisher.Properties;
using SharedResources;
using SharedResources.Mvvm;
using SharedResources.Win32.FileDialogs;
using Utils;

namespace Publisher
{
    internal class OptionsViewModel : ViewModel
    {
        /// <summary>
        /// Passed to the folder dialog as its parent window.
        /// </summary>
        private readonly Window _owner;
        /// <summary>
        /// These initial values are replaced when Load runs at the end of the constructor.
        /// </summary>
        private readonly NotifyingProperty<ValueWithDefaultViewModel<string>> TempPathProperty = N.Create("TempPath", new ValueWithDefaultViewModel<string>());
        private readonly NotifyingProperty<bool> OpenItemAfterPublishProperty = N.Create("OpenItemAfterPublish", true);
        private readonly NotifyingProperty<bool> UseSteamClientProperty = N.Create("UseSteamClient", false);
        private readonly NotifyingProperty<bool> IncludeSignatureProperty = N.Create("IncludeSignature", true);

        public OptionsViewModel([NotNull] Window owner)
        {
            _owner = owner;

            // Validation looks only at Value, so a typed path is checked even while IsDefault is
            // set.
            TempPathProperty.ValidationFunction = s => ValidationFunctions.ValidateAbsoluteDirectory(s.Value,
                true);
            SaveOptionsCommand = new RelayCommand(() =>
            {
                // Saving comes before CloseRequested, so handlers that close the window see
                // settings already persisted.
                Save();
                CloseRequested.Raise(this);
            });
            Load();
        }

        public ValueWithDefaultViewModel<string> TempPath
        {
            get { return GetValue(TempPathProperty); }
            set { SetValue(TempPathProperty, value); }
        }

        public event EventHandler<EventArgs> CloseRequested;

        public ICommand SaveOptionsCommand { get; private set; }

        public bool OpenItemAfterPublish
        {
            get { return GetValue(OpenItemAfterPublishProperty); }
            set { SetValue(OpenItemAfterPublishProperty, value); }
        }


        public bool UseSteamClient
        {
            get { return GetValue(UseSteamClientProperty); }
            set { SetValue(UseSteamClientProperty, value); }
        }

        public bool IncludeSignature
        {
            get { return GetValue(IncludeSignatureProperty); }
            set { SetValue(IncludeSignatureProperty, value); }
        }

        private void Load()
        {
            var settings = Settings.Default;
            TempPath.IsDefault = settings.UseDefaultTempDir;
            TempPath.Value = settings.TempDir;
            // DefaultValue is not stored in settings; it is recomputed from the system temp path
            // on every load.
            TempPath.DefaultValue = System.IO.Path.GetTempPath();
            OpenItemAfterPublish = settings.OpenItemAfterPublish;
            UseSteamClient = settings.UseSteamClient;
            IncludeSignature = settings.IncludeSignature;
        }

        private void Save()
        {
            var settings = Settings.Default;
            // Both the default flag and the custom path are saved, so a custom path survives
            // switching back to the default.
            settings.UseDefaultTempDir = TempPath.IsDefault;
            settings.TempDir = TempPath.Value;
            settings.OpenItemAfterPublish = OpenItemAfterPublish;
            settings.UseSteamClient = UseSteamClient;
            settings.IncludeSignature = IncludeSignature;
            settings.Save();
        }

        public void SelectTempFolder()
        {
            var folderBrowser = new OpenFolderDialog();
            // Value changes only when the dialog reports a confirmed selection; cancelling keeps
            // the previous path.
            if (folderBrowser.ShowDialog(_owner))
            {
                TempPath.Value = folderBrowser.SelectedFolder;
            }
        }
    }
}
