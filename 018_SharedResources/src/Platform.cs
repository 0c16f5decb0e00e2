using System;
using Microsoft.Win32;

namespace SharedResources
{
    /// <summary>
    /// Tells whether the program runs under Proton (Steam's Wine), where window placement from the
    /// native calls cannot be trusted.
    /// </summary>
    public static class Platform
    {
        public static bool IsProton()
        {
            if (!string.IsNullOrEmpty(Environment.GetEnvironmentVariable("STEAM_COMPAT_DATA_PATH")))
                return true;
            try
            {
                using (var key = Registry.LocalMachine.OpenSubKey(@"Software\Wine"))
                    return key != null;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
