/*
 * Validation outcome: the errors found and an overall validity flag.
 */
using System.Collections.Generic;

namespace Publisher
{
    public interface IValidateResult
    {
        IEnumerable<IValidateError> Errors { get; }
        bool IsValid { get; }
    }
}
