/*
 * Declares two view-model contracts that raise RequestClose, one of them with dialog event
 * arguments.
 */
using System;

namespace AddonBuilder
{
    public interface IRequestCloseDialogViewModel
    {
        event EventHandler<RequestCloseDialogEventArgs> RequestClose;
    }
    
    public interface IRequestCloseViewModel
    {
        event EventHandler RequestClose;
    }
}
