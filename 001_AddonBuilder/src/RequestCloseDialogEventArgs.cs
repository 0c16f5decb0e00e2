using System;

namespace AddonBuilder
{
    /// <summary>
    /// Event arguments for <see cref="IRequestCloseDialogViewModel"/> interface
    /// </summary>
    public class RequestCloseDialogEventArgs : EventArgs
    {
        /// <summary>
        /// Gets or set a result of the dialog
        /// </summary>
        public bool DialogResult { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="RequestCloseDialogEventArgs"/> class.
        /// </summary>
        /// <param name="dialogResult">Wanted Dialog result</param>
        public RequestCloseDialogEventArgs(bool dialogResult)
        {
            // True means the dialog closed with accepted changes; OptionsViewModel raises it only
            // after Save.
            this.DialogResult = dialogResult;
        }
    }
}
