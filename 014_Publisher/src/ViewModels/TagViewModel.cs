/*
 * Data for one tag checkbox; its auto-properties raise no change notifications to bound controls.
 */
namespace Publisher.ViewModels
{
    using SharedResources.Mvvm;

    public class TagViewModel : ViewModel
    {
        public string DisplayName { get; set; }

        public string Name { get; set; }

        public bool IsChecked { get; set; }

        public string Description { get; set; }
    }
}
