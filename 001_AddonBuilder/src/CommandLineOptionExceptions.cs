/*
 * Two exception types for command-line parsing: one for an argument whose value is invalid, and
 * one for an argument that is absent. Both keep the name of the argument concerned in
 * ArgumentName, so whoever catches them can report which option caused the error.
 */
using System;
using System.Runtime.Serialization;

namespace AddonBuilder
{
    [Serializable]
    public class InvalidCommandLineArgumentException : Exception
    {
        /// <summary>
        /// The shorter constructors chain to the three-argument one, which is the only place
        /// ArgumentName is assigned. The message and inner exception default to null.
        /// </summary>
        public InvalidCommandLineArgumentException(string argumentName) : this(null, null, argumentName)
        {
        }

        public InvalidCommandLineArgumentException(string message, string argumentName) : this(message, null, argumentName)
        {
        }

        public InvalidCommandLineArgumentException(string message, Exception inner, string argumentName) : base(message, inner)
        {
            this.ArgumentName = argumentName;
        }

        protected InvalidCommandLineArgumentException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }

        public string ArgumentName { get; private set; }
    }

    [Serializable]
    public class MissingCommandLineArgumentException : Exception
    {
        /// <summary>
        /// Same constructor chain as InvalidCommandLineArgumentException: only the three-argument
        /// constructor sets ArgumentName.
        /// </summary>
        public MissingCommandLineArgumentException(string argumentName) : this(null, null, argumentName)
        {
        }

        public MissingCommandLineArgumentException(string message, string argumentName) : this(message, null, argumentName)
        {
        }

        public MissingCommandLineArgumentException(string message, Exception inner, string argumentName) : base(message, inner)
        {
            this.ArgumentName = argumentName;
        }

        protected MissingCommandLineArgumentException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }

        public string ArgumentName { get; private set; }
    }
}
