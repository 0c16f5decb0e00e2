/*
 * Abstract, serializable base for publishing errors; its four constructors only forward to
 * Exception, including the protected one used for serialization.
 */
namespace Publisher
{
    using System;

    [Serializable]
    public abstract class PublishingException : Exception
    {
        public PublishingException() { }
        public PublishingException(string message) : base(message) { }
        public PublishingException(string message, Exception inner) : base(message, inner) { }
        protected PublishingException(
            System.Runtime.Serialization.SerializationInfo info,
            System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
    }
}
