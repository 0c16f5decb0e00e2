using System.Collections.Generic;
using System.Linq;
using System.Windows.Media;
using SharedResources;
using SharedResources.Mvvm;
using SteamLayerWrap;
using Utils;

namespace Publisher
{
    /// <summary>
    /// One workshop item as the user edits it: a new one (PublishedId 0) or one of the user's
    /// published items. Its type is kept as one of the type tags (Mod, Scenario, Campaign,
    /// Composition) and the other tags beside it; Changed turns true with the first edit.
    /// </summary>
    public class WorkshopItemViewModel : ViewModel, IPublishedItem
    {
        private static readonly Dictionary<ArmaWorkshopItemType, string> TypeTags = new Dictionary<ArmaWorkshopItemType, string>
        {
            { ArmaWorkshopItemType.Mod, TagNames.ModTagName },
            { ArmaWorkshopItemType.Scenario, TagNames.ScenarioTagName },
            { ArmaWorkshopItemType.Campaign, TagNames.CampaignTagName },
            { ArmaWorkshopItemType.Composition, TagNames.CompositionTagName },
        };

        private readonly NotifyingProperty<string> NameProperty = N.Create("Name", string.Empty);
        private readonly NotifyingProperty<string> DescriptionProperty = N.Create("Description", string.Empty);
        private readonly NotifyingProperty<string> ChangeNotesProperty = N.Create("ChangeNotes", string.Empty);
        private readonly NotifyingProperty<SteamVisibility> VisibilityProperty = N.Create("Visibility", SteamVisibility.Private);
        private readonly NotifyingProperty<ArmaWorkshopItemType> ItemTypeProperty = N.Create("ItemType", ArmaWorkshopItemType.Mod);
        private readonly NotifyingProperty<string> PreviewImagePathProperty = N.Create<string>("PreviewImagePath", null);
        private readonly NotifyingProperty<string> PublishedPreviewPathProperty = N.Create<string>("PublishedPreviewPath", null);
        private readonly NotifyingProperty<bool> ChangedProperty = N.Create("Changed", false);
        private readonly HashSet<string> _tags = new HashSet<string>();

        /// <summary>
        /// A new item: a private mod with no name, tags or content yet.
        /// </summary>
        public WorkshopItemViewModel()
        {
            Content = new ContentSelectionViewModel();
            Content.PropertyChanged += (sender, args) => Changed = true;
            SocialLinks = new SocialLinksViewModel();
        }

        /// <summary>
        /// One of the user's published items; its type is read from its type tag (Unknown when it
        /// has none).
        /// </summary>
        public WorkshopItemViewModel(SteamFileInfoWrap info)
            : this()
        {
            PublishedId = info.PublishedId;
            ContentSize = info.FileSize;
            Name = info.Title ?? string.Empty;
            Description = info.Description ?? string.Empty;
            Visibility = (SteamVisibility)info.Visibility;
            var tags = info.Tags ?? new List<string>();
            ItemType = TypeTags.Where(t => tags.Contains(t.Value)).Select(t => t.Key).DefaultIfEmpty(ArmaWorkshopItemType.Unknown).First();
            _tags.UnionWith(tags.Where(t => !TypeTags.ContainsValue(t)));
            Changed = false;
        }

        public ulong PublishedId { get; private set; }

        public ulong ContentSize { get; private set; }

        public bool IsContributorItem
        {
            get { return false; }
        }

        public string Name
        {
            get { return GetValue(NameProperty); }
            set { SetValue(NameProperty, value); }
        }

        public string Description
        {
            get { return GetValue(DescriptionProperty); }
            set { SetValue(DescriptionProperty, value); }
        }

        public string ChangeNotes
        {
            get { return GetValue(ChangeNotesProperty); }
            set { SetValue(ChangeNotesProperty, value); }
        }

        public SteamVisibility Visibility
        {
            get { return GetValue(VisibilityProperty); }
            set { SetValue(VisibilityProperty, value); }
        }

        public ArmaWorkshopItemType ItemType
        {
            get { return GetValue(ItemTypeProperty); }
            set
            {
                if (SetValue(ItemTypeProperty, value))
                {
                    NotifyPropertyChanged("Tags");
                }
            }
        }

        /// <summary>
        /// The preview image chosen for this publish (a file path or pack URI); null keeps the
        /// item's current preview.
        /// </summary>
        public string PreviewImagePath
        {
            get { return GetValue(PreviewImagePathProperty); }
            set
            {
                if (SetValue(PreviewImagePathProperty, value))
                {
                    NotifyPropertyChanged("PrevImageSource");
                }
            }
        }

        /// <summary>
        /// The preview image the item has on the workshop, once it is downloaded.
        /// </summary>
        public string PublishedPreviewPath
        {
            get { return GetValue(PublishedPreviewPathProperty); }
            set
            {
                if (SetValue(PublishedPreviewPathProperty, value))
                {
                    NotifyPropertyChanged("PrevImageSource");
                }
            }
        }

        /// <summary>
        /// The chosen preview image, else the published one.
        /// </summary>
        public ImageSource PrevImageSource
        {
            get { return BitmapImageHelper.CreateImageSource(PreviewImagePath ?? PublishedPreviewPath); }
        }

        public bool Changed
        {
            get { return GetValue(ChangedProperty); }
            set { SetValue(ChangedProperty, value); }
        }

        public ContentSelectionViewModel Content { get; private set; }

        public string ContentFolder
        {
            get { return Content.ContentFolder; }
        }

        public SocialLinksViewModel SocialLinks { get; private set; }

        public string TwitterUrl
        {
            get { return SocialLinks.TwitterLink; }
        }

        public string FacebookUrl
        {
            get { return SocialLinks.FacebookLink; }
        }

        public string YoutubeUrl
        {
            get { return SocialLinks.YoutubeLink; }
        }

        public string RedditUrl
        {
            get { return SocialLinks.RedditLink; }
        }

        public string SiteUrl { get; set; }

        /// <summary>
        /// The tags to publish: the item's tags and the tag of its type.
        /// </summary>
        public ISet<string> GetTags()
        {
            var tags = new HashSet<string>(_tags);
            string typeTag;
            if (TypeTags.TryGetValue(ItemType, out typeTag))
            {
                tags.Add(typeTag);
            }

            return tags;
        }

        public ICollection<KeyValuePair<string, string>> GetKeyValueTags()
        {
            return new List<KeyValuePair<string, string>>();
        }

        /// <summary>
        /// The item's tags besides its type tag, also those of groups that its type does not show.
        /// </summary>
        public IEnumerable<string> GetAllTags()
        {
            return _tags.ToList();
        }

        /// <summary>
        /// Applies the tags dialog: the type and the tags that replace the item's.
        /// </summary>
        public void UpdateTypeTags(ArmaWorkshopItemType itemType, ISet<string> tags)
        {
            ItemType = itemType;
            _tags.Clear();
            _tags.UnionWith(tags.Where(t => !TypeTags.ContainsValue(t)));
            NotifyPropertyChanged("Tags");
        }

        /// <summary>
        /// The tags for display, type tag first.
        /// </summary>
        public string Tags
        {
            get { return string.Join(", ", GetTags().OrderBy(t => TypeTags.ContainsValue(t) ? 0 : 1)); }
        }

        /// <summary>
        /// Every change of the item's data marks it as changed; Changed itself and the published
        /// preview do not.
        /// </summary>
        protected override void NotifyPropertyChanged(string propertyName)
        {
            base.NotifyPropertyChanged(propertyName);
            if (propertyName != "Changed" && propertyName != "PublishedPreviewPath" && propertyName != "PrevImageSource")
            {
                Changed = true;
            }
        }
    }
}
