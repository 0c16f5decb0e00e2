/*
 * Reads a required Arma3AppId attribute as a uint, so loading this section fails when the
 * attribute is absent.
 */
using System.Configuration;

namespace AddonBuilder
{
    class SteamHelperConfigurationSection : ConfigurationSection
    {
        [ConfigurationProperty("Arma3AppId", IsRequired = true)]
        public uint Arma3AppId
        {
            get { return (uint) this["Arma3AppId"]; }
            set { this["Arma3AppId"] = value; }
        }
    }
}
