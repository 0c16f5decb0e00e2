using SharedResources.Mvvm;

namespace SharedResources
{
    /// <summary>
    /// The change-notifying base of objects that are not view models (015's Steam facade): the
    /// NotifyingProperty get and set of ViewModel. It names no WPF type, so it loads under Mono.
    /// </summary>
    public class ObservableObject : ViewModel
    {
    }
}
