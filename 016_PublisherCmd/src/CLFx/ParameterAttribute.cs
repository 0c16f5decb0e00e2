using System;

namespace PublisherCmd.CLFx
{
    /// <summary>
    /// Names the command-line switch ("/name:value") that sets the property.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class ParameterAttribute : Attribute
    {
        public ParameterAttribute(string name)
        {
            Name = name;
        }

        public string Name { get; private set; }
    }
}
