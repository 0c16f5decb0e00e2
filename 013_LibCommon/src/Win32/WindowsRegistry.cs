/*
 * Wraps registry reads, writes and key deletion so that failures come back as null or false
 * instead of exceptions.
 */
using System;
using Microsoft.Win32;

namespace LibCommon.Win32 {
    public static class WindowsRegistry {
        /// <summary>
        /// registryPath must start with a root name such as HKEY_CURRENT_USER. Returns defaultValue
        /// when the value is absent, null when the key path does not exist, and null when the
        /// stored value is not a DWORD or access fails.
        /// </summary>
        public static int? GetDword(string registryPath, string key, int defaultValue = 0)
        {
            try {
                return (int?) Registry.GetValue(registryPath, key, defaultValue);
            } catch (Exception){
                return null;
            }
        }

        /// <summary>
        /// An int is stored as a DWORD, and missing keys along the path are created.
        /// </summary>
        public static bool SetDword(string registryPath, string key, int value) {
            try
            {
                Registry.SetValue(registryPath, key, value);
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Same results as GetDword: a non-string value or any error gives null.
        /// </summary>
        public static string GetString(string registryPath, string key, string defaultValue = null) {
            try {
                return (string) Registry.GetValue(registryPath, key, defaultValue);
            } catch (Exception){
                return null;
            }
        }

        public static bool SetString(string registryPath, string key, string value) {
            try {
                Registry.SetValue(registryPath, key, value);
            } catch (Exception){
                return false;
            }
            return true;
        }

        public static bool DeleteKey(RegistryHive registryHive, string registryPath, string key) {
            try {
                var localKey = RegistryKey.OpenBaseKey(registryHive, RegistryView.Default);
                // Deletes key under registryPath, with all its subkeys, in the chosen hive. Returns
                // false on any failure, including a missing path.
                localKey.DeleteSubKeyTree(registryPath + "\\" + key);
            } catch (Exception){
                return false;
            }
            return true;
        }
    }
}
