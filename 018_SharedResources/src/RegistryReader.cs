using Microsoft.Win32;

namespace SharedResources
{
    /// <summary>
    /// Reads registry values by full key name ("HKEY_LOCAL_MACHINE\..."), as Registry.GetValue:
    /// null when the key is missing, the default when the value is.
    /// </summary>
    public interface IRegistryReader
    {
        object GetValue(string keyName, string valueName, object defaultValue);
    }

    public class WindowsRegistryReader : IRegistryReader
    {
        public object GetValue(string keyName, string valueName, object defaultValue)
        {
            return Registry.GetValue(keyName, valueName, defaultValue);
        }
    }
}
