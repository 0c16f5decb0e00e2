using SharedResources;
using SharedResources.Mvvm;

namespace Publisher
{
    /// <summary>
    /// The content of a workshop item: the folder whose files are uploaded. IsSelected tells
    /// whether a folder is chosen, so that this publish uploads content.
    /// </summary>
    public class ContentSelectionViewModel : ViewModel
    {
        private readonly NotifyingProperty<string> ContentFolderProperty = N.Create<string>("ContentFolder", null);

        public string ContentFolder
        {
            get { return GetValue(ContentFolderProperty); }
            set
            {
                if (SetValue(ContentFolderProperty, value))
                {
                    NotifyPropertyChanged("IsSelected");
                }
            }
        }

        public bool IsSelected
        {
            get { return !string.IsNullOrWhiteSpace(ContentFolder); }
        }
    }
}
