/*
 * Internal publishing exception that wraps an inner failure under one fixed message.
 */
namespace Publisher
{
    using System;

    class WorkshopUpdateException : PublishingException
    {
        public WorkshopUpdateException() { }
        public WorkshopUpdateException(Exception inner) : base("Error updating exception.", inner) { }
    }
}
