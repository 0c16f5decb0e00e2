using System;

namespace SharedResources
{
    /// <summary>
    /// Raised by ApplicationBase when a second instance finds the first one running.
    /// </summary>
    public class InstanceAlreadyRunningEventArgs : EventArgs
    {
    }
}
