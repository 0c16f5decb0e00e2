/*
 * Throws ValidationException unless the string value names an existing directory; null fails too,
 * since Directory.Exists returns false for it.
 */
using System;
using System.IO;

namespace PublisherCmd.CLFx
{
    public class DirectoryExistsValidator : IValidator
    {
        public void Validate(string name, Type type, object value)
        {
            var s = (string) value;
            if (!Directory.Exists(s))
            {
                throw new ValidationException(string.Format("{0}: Directory '{1}' doesn't exist.", name, s));
            }
        }
    }
}
