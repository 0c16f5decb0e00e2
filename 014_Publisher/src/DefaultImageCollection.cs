using System.Collections.ObjectModel;

namespace Publisher
{
    /// <summary>
    /// The predefined images a user can pick from (the preview image gallery of ImageControl): image locations,
    /// file paths or pack URIs, declared as a XAML resource.
    /// </summary>
    public class DefaultImageCollection : ObservableCollection<string>
    {
    }
}
