using System;
using System.Collections.Generic;
using System.Linq;
using Publisher;

namespace PublisherCmd
{
    /// <summary>
    /// The content layout has errors that stop publishing; the message lists all findings.
    /// </summary>
    class ValidationErrorException : Exception
    {
        public ValidationErrorException(IEnumerable<IValidateError> errors)
            : base("Content validation failed:" + string.Concat(errors.Select(e => Environment.NewLine + "  " + e.Severity + ": " + e.Message)))
        {
            Errors = errors.ToList();
        }

        public IList<IValidateError> Errors { get; private set; }
    }
}
