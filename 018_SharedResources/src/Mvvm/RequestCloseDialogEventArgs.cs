/*
 * Event data carrying the dialog result a view model wants its dialog closed with.
 */
using System;

namespace SharedResources.Mvvm
{
    public class RequestCloseDialogEventArgs : EventArgs
    {
        public bool DialogResult { get; set; }

        public RequestCloseDialogEventArgs(bool dialogResult)
        {
            DialogResult = dialogResult;
        }
    }
}
