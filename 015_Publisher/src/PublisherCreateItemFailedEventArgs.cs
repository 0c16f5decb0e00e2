/*
 * Empty event data for a failed item creation; it carries no error details.
 */
namespace Publisher
{
    using System;

    public class PublisherCreateItemFailedEventArgs :EventArgs
    {
    }
}
