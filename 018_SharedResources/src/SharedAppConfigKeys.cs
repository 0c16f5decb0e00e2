/*
 * Runs the same reflection pass as ResourceKeys: each public static string field left null or
 * empty is set to its own name, so miniDumpDirName reads "miniDumpDirName".
 */
using System.Linq;
using System.Reflection;

namespace SharedResources
{
    public static class SharedAppConfigKeys
    {
        public static readonly string miniDumpDirName;

        static SharedAppConfigKeys()
        {
            var fields = typeof(SharedAppConfigKeys).GetFields(BindingFlags.Static | BindingFlags.Public).Where(f => f.FieldType == typeof(string));

            foreach (var f in fields)
            {
                var resourceKey = (string)f.GetValue(null);
                if (string.IsNullOrEmpty(resourceKey))
                    f.SetValue(null, f.Name);
            }
        }      
    }
}
