/*
 * Serializable exception for a temporary folder that could not be deleted; it exposes the path and
 * keeps the cause as the inner exception.
 */
namespace Publisher
{
    using System;

    [Serializable]
    public class UnableToDeleteTemporaryFolderException : Exception
    {
        public string TemporaryFolderPath { get; set; }

        public UnableToDeleteTemporaryFolderException(){}

        /// <summary>
        /// The message embeds the path, giving "Unable to delete temporary folder 'T'" for path T.
        /// </summary>
        public UnableToDeleteTemporaryFolderException(Exception inner, string tempDirPath) : base(string.Format("Unable to delete temporary folder '{0}'", tempDirPath), inner)
        {
            TemporaryFolderPath = tempDirPath;
        }
        protected UnableToDeleteTemporaryFolderException(System.Runtime.Serialization.SerializationInfo info,
            System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
    }
}
