/*
 * Finds the enum member of T whose name matches the input, ignoring case. It returns that member's
 * DescriptionAttribute text, or the member name itself when no description is present.
 * Enum.GetNames requires T to be an enum type.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Reflection;

namespace LibCommon.Extension_methods
{
    public static class EnumHelpers<T>
    {
        public static string GetEnumDescription(string value)
        {
            var type = typeof(T);
            var name = Enum
                .GetNames(type)
                .Where(f => f.Equals(value, StringComparison.CurrentCultureIgnoreCase))
                .Select(d => d)
                .FirstOrDefault();

            // An unmatched name gives an empty string rather than null.
            if (name == null)
            {
                return string.Empty;
            }

            var field = type.GetField(name);
            var customAttributes = field.GetCustomAttributes(typeof(DescriptionAttribute), false);

            return customAttributes.Length > 0 ? ((DescriptionAttribute) customAttributes[0]).Description : name;
        }
    }
}
