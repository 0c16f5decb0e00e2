using System;

namespace Utils
{
    /// <summary>
    /// Marks a parameter, field or return value that must not be null. Read by code analysis only.
    /// </summary>
    [AttributeUsage(AttributeTargets.Parameter | AttributeTargets.Property | AttributeTargets.Field | AttributeTargets.Method | AttributeTargets.ReturnValue)]
    public sealed class NotNullAttribute : Attribute
    {
    }
}
