/*
 * Typed configuration section holding four required tool path settings, each read through
 * ConfigurationSection's keyed storage. The string indexer lets callers fetch any of them by key
 * name, as ConfigSectionKeyExtension does.
 */
using System.Configuration;

namespace AddonBuilder
{
    class AddonBuilderConfigurationSection : ConfigurationSection
    {
        [ConfigurationProperty("DefaultBinarizeExe", IsRequired = true)]
        public string DefaultBinarizeExe { get => (string)this["DefaultBinarizeExe"]; set => base["DefaultBinarizeExe"] = value; }

        [ConfigurationProperty("DefaultCfgConvertExe", IsRequired = true)]
        public string DefaultCfgConvertExe { get => (string)this["DefaultCfgConvertExe"]; set => base["DefaultCfgConvertExe"] = value; }

        [ConfigurationProperty("DefaultFileBankExe", IsRequired = true)]
        public string DefaultFileBankExe { get => (string)this["DefaultFileBankExe"]; set => base["DefaultFileBankExe"] = value; }

        [ConfigurationProperty("DefaultDssignFileExe", IsRequired = true)]
        public string DefaultDssignFileExe { get => (string)this["DefaultDssignFileExe"]; set => base["DefaultDssignFileExe"] = value; }


        /// <summary>
        /// Hides the base indexer so lookups return strings directly. The key must match a declared
        /// property name such as "DefaultBinarizeExe".
        /// </summary>
        public new string this[string key] { get => (string)base[key]; }
    }
}
