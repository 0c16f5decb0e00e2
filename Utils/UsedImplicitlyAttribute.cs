using System;

namespace Utils
{
    /// <summary>
    /// Marks a member that is used without a call in code (bound from XAML, or found by reflection).
    /// </summary>
    [AttributeUsage(AttributeTargets.All)]
    public sealed class UsedImplicitlyAttribute : Attribute
    {
    }
}
