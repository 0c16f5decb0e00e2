using System;

namespace SharedResources.Mvvm
{
    /// <summary>
    /// A dialog's view model that asks its window to close, with the dialog result to return.
    /// </summary>
    public interface IRequestCloseDialogViewModel
    {
        event EventHandler<RequestCloseDialogEventArgs> RequestClose;
    }
}
