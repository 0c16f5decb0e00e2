using System;

namespace PublisherCmd.CLFx
{
    /// <summary>
    /// Checks a parsed property value; throws ValidationException when it is not acceptable.
    /// </summary>
    public interface IValidator
    {
        void Validate(string name, Type type, object value);
    }
}
