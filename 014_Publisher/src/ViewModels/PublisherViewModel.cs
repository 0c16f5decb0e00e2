using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Input;
using Publisher.Properties;
using Publisher.ViewModels;
using Publisher.Windows;
using SharedResources;
using SharedResources.Mvvm;
using SteamLayerWrap;
using Utils;
using Utils.IO;
using Utils.Steam;

namespace Publisher
{
    /// <summary>
    /// The main window's view model: starts Steam, keeps the list of the user's published items
    /// and the storage quota, holds the item being edited (a new one or a published one) and runs
    /// its commands: tags, content folder, preview image, publish or update, options and the info
    /// window. Windows and message boxes are opened through IPublisherUi.
    /// </summary>
    public class PublisherViewModel : ViewModel
    {
        private static readonly string[] ImageExtensions = { ".jpg", ".jpeg", ".png", ".gif" };

        private readonly ISteamFacade _steam;
        private readonly IPublisherUi _ui;
        private readonly IPreviewImageLoader _previews;
        private readonly NotifyingProperty<WorkshopItemViewModel> CurrentSelectedItemProperty = N.Create<WorkshopItemViewModel>("CurrentSelectedItem", null);
        private readonly NotifyingProperty<bool> IsSteamReadyProperty = N.Create("IsSteamReady", false);
        private readonly NotifyingProperty<string> NickNameProperty = N.Create<string>("NickName", null);
        private readonly NotifyingProperty<ulong> StorageFreeProperty = N.Create("StorageFree", 0ul);
        private readonly NotifyingProperty<ulong> StorageTotalProperty = N.Create("StorageTotal", 0ul);
        private SynchronizationContext _context;
        private WorkshopItemViewModel _publishingNewItem;

        public PublisherViewModel()
            : this(new PublisherSteamFacade())
        {
        }

        private PublisherViewModel(ISteamFacade steam)
            : this(steam, new PublisherDialogs(), new PreviewImageLoader(steam))
        {
        }

        /// <summary>
        /// previews may be null: published preview images are then not shown.
        /// </summary>
        public PublisherViewModel(ISteamFacade steam, IPublisherUi ui, IPreviewImageLoader previews)
        {
            _steam = steam;
            _ui = ui;
            _previews = previews;
            Items = new ObservableCollection<WorkshopItemViewModel>();
            CurrentSelectedItem = new WorkshopItemViewModel();

            NewItemCommand = new RelayCommand(() => CurrentSelectedItem = new WorkshopItemViewModel());
            PublishCommand = new RelayCommand(() => Publish(CurrentSelectedItem), () => CurrentSelectedItem != null);
            EditTagsCommand = new RelayCommand(EditTags, () => CurrentSelectedItem != null);
            SelectContentFolderCommand = new RelayCommand(SelectContentFolder, () => CurrentSelectedItem != null);
            SelectImageCommand = new RelayCommand(SelectImage, () => CurrentSelectedItem != null);
            SetCurrentImage = new ParamtericRelayCommand<string>(SetImage);
            OpenWebPage = new ParamtericRelayCommand<string>(url => _ui.OpenWebPage(url));
            OpenItemPageCommand = new RelayCommand(
                () => _ui.OpenWebPage(SteamBrowserUtils.GetAddonPageUrl(CurrentSelectedItem.PublishedId, Settings.Default.UseSteamClient)),
                () => CurrentSelectedItem != null && CurrentSelectedItem.PublishedId != 0);
            OptionsCommand = new RelayCommand(() => _ui.ShowOptionsWindow());
            InfoCommand = new RelayCommand(() => _ui.ShowInfoWindow(InfoWindowMode.Info));
            LinksCommand = new RelayCommand(() => _ui.ShowInfoWindow(InfoWindowMode.Links));
        }

        /// <summary>
        /// The user's published items, as Steam last listed them.
        /// </summary>
        public ObservableCollection<WorkshopItemViewModel> Items { get; private set; }

        public WorkshopItemViewModel CurrentSelectedItem
        {
            get { return GetValue(CurrentSelectedItemProperty); }
            set
            {
                if (SetValue(CurrentSelectedItemProperty, value))
                {
                    NotifyPropertyChanged("SelectedListItem");
                    UpdateCommands();
                }
            }
        }

        /// <summary>
        /// The selection of the list: the current item when it is one of the listed items. Picking
        /// an item makes it the current one; clearing the selection keeps the current item.
        /// </summary>
        public WorkshopItemViewModel SelectedListItem
        {
            get { return Items.Contains(CurrentSelectedItem) ? CurrentSelectedItem : null; }
            set
            {
                if (value != null)
                {
                    CurrentSelectedItem = value;
                }
            }
        }

        public bool IsSteamReady
        {
            get { return GetValue(IsSteamReadyProperty); }
            private set { SetValue(IsSteamReadyProperty, value); }
        }

        public string NickName
        {
            get { return GetValue(NickNameProperty); }
            private set { SetValue(NickNameProperty, value); }
        }

        /// <summary>
        /// Free workshop storage of the user, in bytes.
        /// </summary>
        public ulong StorageFree
        {
            get { return GetValue(StorageFreeProperty); }
            private set
            {
                if (SetValue(StorageFreeProperty, value))
                {
                    NotifyPropertyChanged("StorageText");
                }
            }
        }

        public ulong StorageTotal
        {
            get { return GetValue(StorageTotalProperty); }
            private set
            {
                if (SetValue(StorageTotalProperty, value))
                {
                    NotifyPropertyChanged("StorageText");
                }
            }
        }

        public string StorageText
        {
            get { return string.Format("{0} MB free of {1} MB", StorageFree.BytesToMegabytesUInt32(), StorageTotal.BytesToMegabytesUInt32()); }
        }

        public IEnumerable<SteamVisibility> Visibilities
        {
            get { return new[] { SteamVisibility.Public, SteamVisibility.Friends, SteamVisibility.Private }; }
        }

        public IEnumerable<ArmaWorkshopItemType> ItemTypes
        {
            get { return new[] { ArmaWorkshopItemType.Mod, ArmaWorkshopItemType.Scenario, ArmaWorkshopItemType.Campaign, ArmaWorkshopItemType.Composition }; }
        }

        public ICommand NewItemCommand { get; private set; }

        public ICommand PublishCommand { get; private set; }

        public ICommand EditTagsCommand { get; private set; }

        public ICommand SelectContentFolderCommand { get; private set; }

        public ICommand SelectImageCommand { get; private set; }

        /// <summary>
        /// Sets the preview image of the current item; the parameter is the image's location.
        /// </summary>
        public ICommand SetCurrentImage { get; private set; }

        /// <summary>
        /// Opens the address given as the parameter.
        /// </summary>
        public ICommand OpenWebPage { get; private set; }

        public ICommand OpenItemPageCommand { get; private set; }

        public ICommand OptionsCommand { get; private set; }

        public ICommand InfoCommand { get; private set; }

        public ICommand LinksCommand { get; private set; }

        /// <summary>
        /// Starts Steam in the background; call on the user interface thread, whose context then
        /// receives Steam's events.
        /// </summary>
        public void Init()
        {
            _context = SynchronizationContext.Current;
            _steam.SetSynchronizationContext();
            _steam.SteamInitialized += (sender, e) => OnContext(() => OnSteamInitialized(e.Status));
            _steam.PublishedListChanged += (sender, e) => LoadItems(e.List, e.Added);
            _steam.InitSteam();
        }

        public void Shutdown()
        {
            if (_previews != null)
            {
                _previews.Save();
            }

            if (_steam.IsSteamInitialized)
            {
                _steam.Shutdown();
            }
        }

        /// <summary>
        /// Runs the action on the user interface's context: at once when already there.
        /// </summary>
        private void OnContext(Action action)
        {
            if (_context == null || SynchronizationContext.Current == _context)
            {
                action();
            }
            else
            {
                _context.Post(state => action(), null);
            }
        }

        private void OnSteamInitialized(SteamInitStatus status)
        {
            switch (status)
            {
                case SteamInitStatus.Success:
                    IsSteamReady = true;
                    NickName = _steam.CachedNickName;
                    LoadItems(_steam.GetPublishedContentList(), new List<ulong>());
                    break;
                case SteamInitStatus.SteamIsNotRunning:
                    _ui.ShowMessage("SteamIsNotRunning");
                    break;
                case SteamInitStatus.SteamIsOffline:
                    _ui.ShowMessage("SteamIsOffline");
                    break;
                default:
                    _ui.ShowMessage("SteamInitializationFailed");
                    break;
            }
        }

        /// <summary>
        /// Replaces the list with Steam's; items with unpublished edits are kept as they are. The
        /// selected item stays selected; a new item that is being published is replaced by the
        /// item that Steam added for it.
        /// </summary>
        private void LoadItems(IEnumerable<SteamFileInfoWrap> list, ICollection<ulong> added)
        {
            var current = CurrentSelectedItem;
            var kept = Items.Where(i => i.Changed).ToDictionary(i => i.PublishedId);
            Items.Clear();
            foreach (var info in list)
            {
                WorkshopItemViewModel item;
                if (!kept.TryGetValue(info.PublishedId, out item))
                {
                    item = new WorkshopItemViewModel(info);
                    if (_previews != null)
                    {
                        _previews.Load(item, info.PrevfileHandle);
                    }
                }

                Items.Add(item);
            }

            var selectId = current == null ? 0 : current.PublishedId;
            if (current != null && current == _publishingNewItem && added != null && added.Count == 1)
            {
                selectId = added.First();
                _publishingNewItem = null;
            }

            if (selectId != 0)
            {
                CurrentSelectedItem = Items.FirstOrDefault(i => i.PublishedId == selectId) ?? current;
            }

            UpdateStorageQuota();
        }

        private void UpdateStorageQuota()
        {
            var quota = _steam.GetStorageQuota();
            StorageFree = quota.Free;
            StorageTotal = quota.Total;
        }

        private void EditTags()
        {
            _ui.ShowTagsWindow(new TagsViewModel(CurrentSelectedItem));
        }

        private void SelectContentFolder()
        {
            var folder = _ui.SelectFolder("AddFolderDialogTitle", CurrentSelectedItem.Content.ContentFolder);
            if (folder != null)
            {
                CurrentSelectedItem.Content.ContentFolder = folder;
            }
        }

        private void SelectImage()
        {
            var path = _ui.SelectImageFile("SelectPreviewImageDialogTitle");
            if (path != null)
            {
                SetImage(path);
            }
        }

        /// <summary>
        /// A file must have an image extension (.jpg, .jpeg, .png, .gif) and be readable; a pack
        /// URI (a predefined image) is taken as it is.
        /// </summary>
        private void SetImage(string location)
        {
            if (CurrentSelectedItem == null || string.IsNullOrWhiteSpace(location))
            {
                return;
            }

            if (!location.StartsWith("pack:", StringComparison.OrdinalIgnoreCase))
            {
                if (!ImageExtensions.Contains(Path.GetExtension(location).ToLowerInvariant()))
                {
                    _ui.ShowMessage("NotAnImageError", location);
                    return;
                }

                try
                {
                    File.OpenRead(location).Dispose();
                }
                catch (Exception e)
                {
                    _ui.ShowMessage("ImageReadError", location, e.Message);
                    return;
                }
            }

            CurrentSelectedItem.PreviewImagePath = location;
        }

        /// <summary>
        /// Checks the item, asks before an existing item is updated, then publishes it in the
        /// progress window. A mod gets its meta.cpp written into the published copy.
        /// </summary>
        private void Publish(WorkshopItemViewModel item)
        {
            if (!CanPublish(item))
            {
                return;
            }

            if (item.PublishedId != 0 && !_ui.ShowText("MsgBox_DoYouWantUpdateMod_Body", "MsgBox_DoYouWantUpdateMod_Caption", true))
            {
                return;
            }

            var processors = item.ItemType == ArmaWorkshopItemType.Mod
                ? new IModContentProcessor[] { new AddMetadataFileContentProcessor() }
                : new IModContentProcessor[0];
            _publishingNewItem = item.PublishedId == 0 ? item : null;
            if (_ui.ShowPublishWindow(_steam, item, processors))
            {
                UpdateStorageQuota();
            }

            _publishingNewItem = null;
        }

        /// <summary>
        /// The rules an item must meet before it is sent, in this order: Steam started, a name,
        /// the byte limits of name, description and change notes, an existing content folder that
        /// fits into the free storage, and for a mod the content layout (errors stop, warnings
        /// ask). Each broken rule shows its message and stops the check.
        /// </summary>
        private bool CanPublish(WorkshopItemViewModel item)
        {
            if (!_steam.IsSteamInitialized)
            {
                _ui.ShowMessage("SteamIsNotRunning");
                return false;
            }

            if (string.IsNullOrWhiteSpace(item.Name))
            {
                _ui.ShowText("MsgBox_EmptyName", "MsgBox_ErrorCaption", false);
                return false;
            }

            if (Encoding.UTF8.GetByteCount(item.Name.Trim()) > Consts.MaximumTitleLengthInBytes)
            {
                _ui.ShowMessage("TitleTooLongError", Consts.MaximumTitleLengthInBytes);
                return false;
            }

            if (Encoding.UTF8.GetByteCount(item.Description ?? string.Empty) > Consts.MaximumDescriptionLengthInBytes)
            {
                _ui.ShowMessage("DescriptionTooLongError", Consts.MaximumDescriptionLengthInBytes);
                return false;
            }

            if (Encoding.UTF8.GetByteCount(item.ChangeNotes ?? string.Empty) > Consts.MaximumChangeNotesLengthInBytes)
            {
                _ui.ShowMessage("ChangeNotesTooLongError", Consts.MaximumChangeNotesLengthInBytes);
                return false;
            }

            if (!item.Content.IsSelected || !Directory.Exists(item.ContentFolder))
            {
                _ui.ShowText("MsgBox_NoFileSelected", "MsgBox_ErrorCaption", false);
                return false;
            }

            var size = FileSystemUtils.MeasureDirectory(item.ContentFolder).Size;
            if (size > StorageFree)
            {
                _ui.ShowMessage("NotEnoughSpaceInCloud", size.BytesToMegabytesUInt32(), StorageFree.BytesToMegabytesUInt32());
                return false;
            }

            if (item.ItemType != ArmaWorkshopItemType.Mod)
            {
                return true;
            }

            var errors = new ModContentStructureValidator().Validate(item.ContentFolder, item.GetTags(), item.ItemType).Errors.ToList();
            var fatal = errors.Where(e => e.Severity == Severity.Error).ToList();
            if (fatal.OfType<ModContentStructureValidator.NoAddonsDirError>().Any())
            {
                _ui.ShowMessage("NoAddonsDirInContent");
                return false;
            }

            if (fatal.Any())
            {
                _ui.ShowMessage("WrongModStructure", string.Join(Environment.NewLine, fatal.Select(e => e.Message)));
                return false;
            }

            var warnings = errors.Where(e => e.Severity == Severity.Warning).ToList();
            return !warnings.Any() || _ui.ShowMessage("WrongModStructureWarning", string.Join(Environment.NewLine, warnings.Select(e => e.Message)));
        }

        private void UpdateCommands()
        {
            foreach (var command in new[] { PublishCommand, EditTagsCommand, SelectContentFolderCommand, SelectImageCommand, OpenItemPageCommand }.OfType<IUpdateableCommand>())
            {
                command.Update();
            }
        }
    }
}
