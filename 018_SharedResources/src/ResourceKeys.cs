/*
 * Gives every public static string field of ResourceKeys that is still null or empty its own field
 * name, via reflection in the static constructor, so CursorPath reads "CursorPath".
 */
using System.Linq;
using System.Reflection;

// ReSharper disable InconsistentNaming
namespace SharedResources
{
    public static class ResourceKeys
    {
        public static readonly string CursorPath;

        static ResourceKeys()
        {
            var fields = typeof (ResourceKeys).GetFields(BindingFlags.Static | BindingFlags.Public).Where(f => f.FieldType == typeof (string));

            foreach (var f in fields)
            {
                var resourceKey = (string)f.GetValue(null);
                if (string.IsNullOrEmpty(resourceKey))
                    f.SetValue(null, f.Name);
            }
        }
    }
}
