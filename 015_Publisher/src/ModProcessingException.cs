/*
 * Defines an internal publishing exception that wraps a failure raised while a mod content
 * processor runs.
 */
namespace Publisher
{
    using System;

    class ModProcessingException : PublishingException
    {
        public ModProcessingException() {}

        /// <summary>
        /// The message names the processor's runtime type, as in "Error processing 'X.Y'", or
        /// "(null)" when no processor is passed.
        /// </summary>
        public ModProcessingException(Exception inner, IModContentProcessor processor) : base(
            $"Error processing '{(processor == null ? "(null)" : processor.GetType().ToString())}'", inner)
        { }
    }
}
