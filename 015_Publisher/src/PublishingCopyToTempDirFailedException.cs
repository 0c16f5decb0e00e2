/*
 * Publishing exception for a failed copy of content into a temporary folder; it carries that
 * folder's path.
 */
namespace Publisher
{
    using System;

    [Serializable]
    public class PublishingCopyToTempDirFailedException : PublishingException
    {
        /// <summary>
        /// Set only by the three-argument constructor; it stays null for the other constructors.
        /// </summary>
        public string TemporaryFolderPath { get; private set; }

        public PublishingCopyToTempDirFailedException(){}

        public PublishingCopyToTempDirFailedException(string message) : base(message){}

        public PublishingCopyToTempDirFailedException(string message, Exception inner, string temporaryFolderPath ) : base(message, inner)
        {
            TemporaryFolderPath = temporaryFolderPath;
        }

        protected PublishingCopyToTempDirFailedException(System.Runtime.Serialization.SerializationInfo info,
            System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
    }
}
