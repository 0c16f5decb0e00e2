using System.Windows;

namespace SharedResources
{
    /// <summary>
    /// What a message box shows: Body and Caption are format strings filled by Show's arguments.
    /// A null button content falls back to the standard caption. Declared in code or as a XAML
    /// resource.
    /// </summary>
    public class MessageBoxTemplate
    {
        public string Body { get; set; }
        public string Caption { get; set; }
        public MessageBoxButton Buttons { get; set; }
        public MessageBoxImage Image { get; set; }

        public object OkContent { get; set; }
        public object YesContent { get; set; }
        public object NoContent { get; set; }
        public object CancelContent { get; set; }
    }
}
