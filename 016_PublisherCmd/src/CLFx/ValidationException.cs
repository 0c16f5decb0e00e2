/*
 * Thrown by validators when a parsed value is rejected.
 */
using System;

namespace PublisherCmd.CLFx
{
    public class ValidationException : Exception
    {
        public ValidationException(string message) : base(message)
        {
        }
    }
}
