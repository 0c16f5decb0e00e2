/*
 * Exception carrying the exit code that Main ends with, along with its message.
 */
using System;

namespace PublisherCmd
{
    class TerminalErrorException : Exception
    {
        public ProgramExitCode ExitCode { get; private set; }
        /// <summary>
        /// Hides Exception.Message without passing the text to the base constructor, so the text is
        /// seen only through a TerminalErrorException reference.
        /// </summary>
        public new string Message { get; private set; }

        public TerminalErrorException(string message, ProgramExitCode exitCode)
        {
            Message = message;
            ExitCode = exitCode;
        }
    }
}
