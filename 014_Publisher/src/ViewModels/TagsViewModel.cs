/*
 * Edits a workshop item's tags by type. It copies the item's tags into a working set and shows
 * checkbox groups for the tag groups that apply to the current type. Checkbox states are folded
 * back into the set before regrouping or saving. The update command writes the set and type back
 * to the item and asks the dialog to close.
 */
namespace Publisher.ViewModels
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.ComponentModel;
    using System.Linq;
    using System.Windows.Input;

    using SharedResources;
    using SharedResources.Mvvm;

    using Utils;

    using TagFactory = Publisher.TagFactory;
    using TagGroup = Publisher.TagGroup;

    public class TagsViewModel : ViewModel, IRequestCloseDialogViewModel
    {
        private readonly WorkshopItemViewModel _item;

        private ArmaWorkshopItemType _itemType;

        private TagGroup _dlcsGroup;

        /// <summary>
        /// The mod tags the workshop item have
        /// </summary>
        private ISet<string> _tags;

        public ArmaWorkshopItemType ItemType
        {
            get
            {
                return this._itemType;
            }
            set
            {
                if (this.SetValue(ref this._itemType, value))
                {
                    this.Setup(this._itemType);
                }
            }
        }

        public ObservableCollection<TagGroupViewModel> PrimaryTypeGroups { get; set; }

        public TagGroup DlcsGroup
        {
            get
            {

                return this._dlcsGroup;
            }
            set
            {
                this.SetValue(ref this._dlcsGroup, value);
            }
        }

        public ICommand UpdateTagsCommand { get; private set; }

        private bool init = true;

        public TagsViewModel(WorkshopItemViewModel item)
        {
            this.PrimaryTypeGroups = new ObservableCollection<TagGroupViewModel>();
            this._item = item;
            // This is a working copy; the item itself is untouched until UpdateTagsCommand runs.
            this._tags = new HashSet<string>(this._item.GetAllTags());

            this.UpdateTagsCommand = new RelayCommand(
                () =>
                    {
                        this.UpdateFromUI();
                        // Checkbox states are folded in first, then a fresh copy of the set is
                        // passed, so the item gets a set separate from this working one.
                        item.UpdateTypeTags(this.ItemType, new HashSet<string>(this._tags));
                        this.RequestClose.Raise(this, new RequestCloseDialogEventArgs(true));
                    });

            // The setter calls Setup only when the type differs from the field's default value, so
            // Setup is also called explicitly. While init is still true, neither call reads the
            // still-empty checkbox groups.
            this.ItemType = item.ItemType;
            this.Setup(this._itemType);
            this.init = false;
        }

        /// <summary>
        /// Настраивает Тэги в соответствии с текущим типом
        /// </summary>
        /// <param name="itemType">
        /// The item Type.
        /// </param>
        private void Setup(ArmaWorkshopItemType itemType)
        {
            // Before the groups are rebuilt for a new type, the current checkbox states are saved
            // into the tag set. This way choices survive a switch to another type and back.
            if (!this.init)
            {
                this.UpdateFromUI();
            }

            this.PrimaryTypeGroups.Clear();

            // Составим Группы Тэгов для главных типов
            foreach (var primaryGroup in TagFactory.GetGroups())
            {
                if (primaryGroup.IsApplicable(itemType))
                {
                    var group = new TagGroupViewModel { GroupName = primaryGroup.GroupName };
                    foreach (var tag in primaryGroup.Tags)
                    {
                        group.Tags.Add(new TagViewModel
                        {
                            DisplayName = tag.DisplayName,
                            Name = tag.Name,
                            Description = "Description for " + tag.DisplayName + ".",
                            IsChecked = this._tags.Contains(tag.Name)
                        });
                    }

                    this.PrimaryTypeGroups.Add(group);
                }
            }
        }

        private void UpdateFromUI()
        {
            // Only tags shown in the groups are touched. With the set {A, B, X}, A checked and B
            // unchecked, B is removed and A added, giving {A, X}. Removal runs first, so a name
            // shown in two groups with mixed states ends up present.
            var addedTags = this.PrimaryTypeGroups.SelectMany(t => t.Tags).Where(t => t.IsChecked).Select(t => t.Name);
            var removedTags = this.PrimaryTypeGroups.SelectMany(t => t.Tags).Where(t => !t.IsChecked).Select(t => t.Name);

            foreach (var removedTag in removedTags)
            {
                this._tags.Remove(removedTag);
            }

            this._tags.UnionWith(addedTags);
        }

        public event EventHandler<RequestCloseDialogEventArgs> RequestClose;
    }
}
