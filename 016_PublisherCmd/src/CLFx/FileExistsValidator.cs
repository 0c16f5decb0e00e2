/*
 * Throws ValidationException, naming the property and the path, unless the string value is an
 * existing file; null fails, since File.Exists returns false for it.
 */
using System;
using System.IO;

namespace PublisherCmd.CLFx
{
    public class FileExistsValidator : IValidator
    {
        public void Validate(string name, Type type, object value)
        {
            var s = (string) value;
            if (!File.Exists(s))
            {
                throw new ValidationException(string.Format("{0}: File '{1}' doesn't exist.", name, s));
            }
        }
    }
}
