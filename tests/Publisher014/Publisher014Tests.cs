using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using Publisher;
using Publisher.ViewModels;
using SharedResources.Mvvm;
using SteamLayerWrap;
using Xunit;

namespace Tests.Publisher014
{
    public class Publisher014Tests : IDisposable
    {
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "pub014_" + Guid.NewGuid().ToString("N"));
        private readonly Publisher014Steam _steam = new Publisher014Steam();
        private readonly Publisher014Ui _ui = new Publisher014Ui();
        private readonly PublisherViewModel _vm;

        public Publisher014Tests()
        {
            Directory.CreateDirectory(Path.Combine(_dir, "temp"));
            _ui.TempDir = Path.Combine(_dir, "temp");
            _steam.Items.Add(new SteamFileInfoWrap { PublishedId = 11, Title = "Old mission", Tags = new List<string> { "Scenario", "Altis" }, Visibility = 1 });
            _steam.Items.Add(new SteamFileInfoWrap { PublishedId = 12, Title = "Old mod", Tags = new List<string> { "Mod", "Weapon" } });
            _vm = new PublisherViewModel(_steam, _ui, null);
        }

        public void Dispose()
        {
            Directory.Delete(_dir, true);
        }

        private string File(string relative, int size = 1)
        {
            var path = Path.Combine(_dir, relative);
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            System.IO.File.WriteAllBytes(path, new byte[size]);
            return path;
        }

        /// <summary>A new mod with a name and a content folder that holds addons/a.pbo.</summary>
        private WorkshopItemViewModel NewMod()
        {
            File("mod/addons/a.pbo");
            _vm.Init();
            _vm.NewItemCommand.Execute(null);
            var item = _vm.CurrentSelectedItem;
            item.Name = "My mod";
            item.Content.ContentFolder = Path.Combine(_dir, "mod");
            return item;
        }

        [Fact]
        public void Init_ListsTheUsersItemsWithTypeAndTags_AndTheStorageQuota()
        {
            _vm.Init();

            Assert.True(_vm.IsSteamReady);
            Assert.Equal("tester", _vm.NickName);
            Assert.Equal(new[] { "Old mission", "Old mod" }, _vm.Items.Select(i => i.Name));
            var mission = _vm.Items[0];
            Assert.Equal(ArmaWorkshopItemType.Scenario, mission.ItemType);
            Assert.Equal(SteamVisibility.Friends, mission.Visibility);
            Assert.Equal(new[] { "Altis" }, mission.GetAllTags());
            Assert.False(mission.Changed);
            Assert.Equal("60 MB free of 100 MB", _vm.StorageText);
        }

        [Theory]
        [InlineData(SteamInitStatus.SteamIsNotRunning, "SteamIsNotRunning")]
        [InlineData(SteamInitStatus.SteamInitializationFailed, "SteamInitializationFailed")]
        public void Init_SteamFailure_ShowsItsMessageAndListsNothing(SteamInitStatus status, string message)
        {
            _steam.InitStatus = status;

            _vm.Init();

            Assert.Equal(new[] { message }, _ui.Shown);
            Assert.Empty(_vm.Items);
            Assert.False(_vm.IsSteamReady);
        }

        [Fact]
        public void PublishNewMod_UploadsTheItemWithItsTypeTagAndMetaFile_ThenSelectsItFromTheNewList()
        {
            var item = NewMod();
            item.Description = "About";
            item.Visibility = SteamVisibility.Public;
            item.UpdateTypeTags(ArmaWorkshopItemType.Mod, new HashSet<string> { "Weapon" });
            _ui.AfterUpload = () =>
            {
                // Steam lists the new item while the progress window is open.
                _steam.Items.Add(new SteamFileInfoWrap { PublishedId = 500, Title = "My mod", Tags = new List<string> { "Mod", "Weapon" } });
                _steam.RaiseListChanged(500);
            };

            _vm.PublishCommand.Execute(null);

            Assert.Equal(new[] { "PublishWindow" }, _ui.Shown);
            Assert.Equal(new[] { "Mod", "Weapon" }, _steam.Uploaded.Tags.OrderBy(t => t));
            Assert.Equal("My mod", _steam.Uploaded.Name);
            Assert.Equal("About", _steam.Uploaded.Desc);
            Assert.Equal((int)SteamVisibility.Public, _steam.Uploaded.Visibility);
            Assert.Equal(500UL, _ui.CompletedId);
            Assert.Equal(new[] { "addons/a.pbo", "meta.cpp" }, _steam.UploadedFiles);
            Assert.False(System.IO.File.Exists(Path.Combine(_dir, "mod", "meta.cpp")));
            Assert.Equal(500UL, _vm.CurrentSelectedItem.PublishedId);
            Assert.Same(_vm.CurrentSelectedItem, _vm.SelectedListItem);
        }

        [Fact]
        public void OnTheSteamStandIn_UnderAUserInterfaceThread_PublishesANewModThenUpdatesIt()
        {
            var steamDir = Path.Combine(_dir, "steam");
            Directory.CreateDirectory(steamDir);
            File("mod/addons/a.pbo");
            Environment.SetEnvironmentVariable("STEAM_STANDIN_DIR", steamDir);
            // The facade reads config.bin beside the entry program, which a test's domain lacks: running
            // PublisherCmd.exe (beside config.bin, as in the install) with an unknown verb, which ends at
            // once, makes it the entry program.
            if (Assembly.GetEntryAssembly() == null) AppDomain.CurrentDomain.ExecuteAssembly(typeof(PublisherCmd.ConsoleStatusReporter).Assembly.Location, new[] { "none" });
            var ui = new UiThread();
            var facade = new PublisherSteamFacade();
            PublisherViewModel vm = null;
            try
            {
                Assert.True(ui.Run(() => { vm = new PublisherViewModel(facade, _ui, null); vm.Init(); }, TimeSpan.FromSeconds(10)));
                Assert.True(ui.WaitFor(() => vm.IsSteamReady, TimeSpan.FromSeconds(10)), string.Join(" ", _ui.Shown));
                Assert.True(ui.Run(() =>
                {
                    vm.NewItemCommand.Execute(null);
                    vm.CurrentSelectedItem.Name = "My mod";
                    vm.CurrentSelectedItem.Content.ContentFolder = Path.Combine(_dir, "mod");
                    vm.PublishCommand.Execute(null);
                }, TimeSpan.FromSeconds(20)), "the publish did not end");
                var id = _ui.CompletedId;
                var content = Path.Combine(steamDir, "items", id.ToString(), "content");
                Assert.True(System.IO.File.Exists(Path.Combine(content, "addons", "a.pbo")));
                Assert.True(ui.WaitFor(() => vm.Items.Any(i => i.PublishedId == id && i.Name == "My mod") && vm.CurrentSelectedItem.PublishedId == id, TimeSpan.FromSeconds(10)));

                File("mod/addons/b.pbo");
                var published = vm.CurrentSelectedItem;
                Assert.True(ui.Run(() =>
                {
                    vm.CurrentSelectedItem.Content.ContentFolder = Path.Combine(_dir, "mod");
                    vm.CurrentSelectedItem.Description = "Second";
                    vm.PublishCommand.Execute(null);
                }, TimeSpan.FromSeconds(20)), "the update did not end");
                Assert.True(System.IO.File.Exists(Path.Combine(content, "addons", "b.pbo")));
                // Closing the progress window asks during the upload, not after it.
                Assert.Equal(new[] { true, false }, _ui.Publishing.Skip(_ui.Publishing.Count - 2));
                Assert.True(ui.WaitFor(() => vm.Items.Single() != published && vm.Items.Single().Description == "Second", TimeSpan.FromSeconds(10)));
                // Code that awaits a new item may at once ask for another.
                async System.Threading.Tasks.Task<ulong> TwoItems() { await facade.CreateItemAsync(); return await facade.CreateItemAsync(); }
                System.Threading.Tasks.Task<ulong> two = null;
                Assert.True(ui.Run(() => two = TwoItems(), TimeSpan.FromSeconds(10)));
                Assert.True(ui.WaitFor(() => two.IsCompleted, TimeSpan.FromSeconds(10)));
                Assert.NotEqual(id, two.Result);
                facade.Shutdown();
            }
            finally
            {
                Environment.SetEnvironmentVariable("STEAM_STANDIN_DIR", null);
            }
        }

        [Fact]
        public void PublishedListChanged_KeepsAnItemWithUnpublishedEdits_AndRenewsTheOthers()
        {
            _vm.Init();
            var untouched = _vm.Items[0];
            untouched.PublishedPreviewPath = File("preview.png");
            var edited = _vm.Items[1];
            edited.Description = "not yet sent";
            _vm.SelectedListItem = edited;

            _steam.RaiseListChanged();

            Assert.Same(edited, _vm.Items[1]);
            Assert.Same(edited, _vm.CurrentSelectedItem);
            Assert.NotSame(untouched, _vm.Items[0]);
        }

        [Fact]
        public void UpdateOfAPublishedItem_AsksFirst_AndANoSendsNothing()
        {
            var item = NewMod();
            var published = _vm.Items[1];
            published.Content.ContentFolder = item.ContentFolder;
            _vm.SelectedListItem = published;
            _ui.Answer = false;

            _vm.PublishCommand.Execute(null);

            Assert.Equal(new[] { "MsgBox_DoYouWantUpdateMod_Body" }, _ui.Shown);
            Assert.Null(_steam.Uploaded);
        }

        [Fact]
        public void PublishNewScenario_HasNoMetaFile()
        {
            var item = NewMod();
            item.ItemType = ArmaWorkshopItemType.Scenario;

            _vm.PublishCommand.Execute(null);

            Assert.Empty(_ui.Processors);
            Assert.Equal(new[] { "addons/a.pbo" }, _steam.UploadedFiles);
            Assert.Contains("Scenario", _steam.Uploaded.Tags);
        }

        [Theory]
        [InlineData("notrunning", "SteamIsNotRunning")]
        [InlineData("name", "MsgBox_EmptyName")]
        [InlineData("longname", "TitleTooLongError")]
        [InlineData("notes", "ChangeNotesTooLongError")]
        [InlineData("nofolder", "MsgBox_NoFileSelected")]
        [InlineData("quota", "NotEnoughSpaceInCloud")]
        [InlineData("noaddons", "NoAddonsDirInContent")]
        [InlineData("warning", "WrongModStructureWarning")]
        public void Publish_ABrokenRule_ShowsItsMessageAndSendsNothing(string fault, string message)
        {
            var item = NewMod();
            _ui.Answer = false;
            switch (fault)
            {
                case "notrunning": _steam.Shutdown(); break;
                case "name": item.Name = " "; break;
                case "longname": item.Name = new string('\u00e9', 65); break;
                case "notes": item.ChangeNotes = new string('x', 8001); break;
                case "nofolder": item.Content.ContentFolder = Path.Combine(_dir, "missing"); break;
                case "quota": _steam.Quota = new StorageQuotaInfo { Total = 10, Free = 0 }; _steam.RaiseListChanged(); break;
                case "noaddons": Directory.Move(Path.Combine(_dir, "mod/addons"), Path.Combine(_dir, "mod/data")); break;
                case "warning": File("mod/extra.pbo"); break;
            }

            _vm.PublishCommand.Execute(null);

            Assert.Equal(new[] { message }, _ui.Shown);
            Assert.Null(_steam.Uploaded);
        }

        [Fact]
        public void ModContentWarning_AnsweredYes_Publishes()
        {
            NewMod();
            File("mod/extra.pbo");

            _vm.PublishCommand.Execute(null);

            Assert.Equal(new[] { "WrongModStructureWarning", "PublishWindow" }, _ui.Shown);
        }

        [Fact]
        public void PreviewImage_MustBeAReadableImageFile()
        {
            var item = NewMod();
            var text = File("notes.txt");
            var png = File("preview.png");

            _vm.SetCurrentImage.Execute(text);
            _vm.SetCurrentImage.Execute(Path.Combine(_dir, "gone.png"));
            Assert.Equal(new[] { "NotAnImageError", "ImageReadError" }, _ui.Shown);
            Assert.Null(item.PreviewImagePath);

            _vm.SetCurrentImage.Execute(png);
            Assert.Equal(png, item.PreviewImagePath);
        }

        [Fact]
        public void OpenItemPage_OpensThePageOfThePublishedItem()
        {
            _vm.Init();
            Assert.False(_vm.OpenItemPageCommand.CanExecute(null));

            _vm.SelectedListItem = _vm.Items[1];
            _vm.OpenItemPageCommand.Execute(null);

            Assert.EndsWith("12", Assert.Single(_ui.Shown));
        }

        [Fact]
        public void TagsDialog_ShowsTheGroupsOfTheType_KeepsTagsAcrossTypeSwitches_AndAppliesThem()
        {
            _vm.Init();
            var item = _vm.Items[1];
            var tags = new TagsViewModel(item);
            var closed = new List<bool>();
            tags.RequestClose += (sender, e) => closed.Add(e.DialogResult);

            Assert.Equal(new[] { "Mod Type", "Mod Target", "Required DLC" }, tags.PrimaryTypeGroups.Select(g => g.GroupName));
            Assert.True(tags.PrimaryTypeGroups[0].Tags.Single(t => t.Name == "Weapon").IsChecked);

            tags.ItemType = ArmaWorkshopItemType.Scenario;
            Assert.Equal(new[] { "Scenario Gameplay", "Scenario Type", "Scenario Map", "Required DLC" }, tags.PrimaryTypeGroups.Select(g => g.GroupName));
            tags.PrimaryTypeGroups[2].Tags.Single(t => t.Name == "Stratis").IsChecked = true;
            tags.UpdateTagsCommand.Execute(null);

            Assert.Equal(new[] { true }, closed);
            Assert.Equal(ArmaWorkshopItemType.Scenario, item.ItemType);
            Assert.Equal(new[] { "Scenario", "Stratis", "Weapon" }, item.GetTags().OrderBy(t => t));
            Assert.True(item.Changed);
        }

        [Fact]
        public void SteamErrorRegistry_LoadsAndNamesTheCodesOfTheFailureDialog()
        {
            Assert.StartsWith("AccessDenied", SteamErrorRegistry.Errors[15]);
            Assert.False(SteamErrorRegistry.Errors.ContainsKey(68));
        }

        [Fact]
        public void CorruptedSignatures_AreShownWhileAnyFileIsListed()
        {
            var result = new CorruptedSignatures();
            result.CorruptedSignatureFiles.Add("a.pbo.key.bisign");
            Assert.True(result.ShowCorrupted);

            result.CorruptedSignatureFiles.Clear();
            Assert.False(result.ShowCorrupted);
        }
    }
}
