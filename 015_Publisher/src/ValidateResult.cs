/*
 * Immutable validation outcome that holds the errors found and whether there were none.
 */
namespace Publisher
{
    using System.Collections.Generic;
    using System.Linq;

    public class ValidateResult : IValidateResult
    {
        public ValidateResult(IEnumerable<IValidateError> errors)
        {
            // A null error sequence counts as empty, so Errors is never null and IsValid is then
            // true.
            Errors = errors ?? Enumerable.Empty<IValidateError>();
            IsValid = !Errors.Any();
        }

        public IEnumerable<IValidateError> Errors { get; private set; }

        public bool IsValid { get; private set; }
    }
}
