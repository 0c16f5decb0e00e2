/*
 * Serializable exception for a temporary folder that could not be created; it exposes the path and
 * keeps the cause as the inner exception.
 */
namespace Publisher
{
    using System;

    [Serializable]
    public class UnableToCreateTemporaryFolderException : Exception
    {
        public string TemporaryFolderPath { get; set; }

        public UnableToCreateTemporaryFolderException(){}

        /// <summary>
        /// The message embeds the path, giving "Unable to create temporary folder 'T'" for path T.
        /// </summary>
        public UnableToCreateTemporaryFolderException(Exception inner, string tempDirPath) : base(string.Format("Unable to create temporary folder '{0}'", tempDirPath), inner)
        {
            TemporaryFolderPath = tempDirPath;
        }

        protected UnableToCreateTemporaryFolderException(System.Runtime.Serialization.SerializationInfo info,
            System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
    }
}
