/*
 * Binding for use from XAML that turns a configuration key into a fixed string. The key given as
 * the path is looked up in the addonBuilderSettings section, and that value, prefixed with the
 * Arma 3 tools path, becomes the binding source.
 */
using System.Configuration;
using System.Windows;
using System.Windows.Data;
using System.Windows.Markup;
using Steam;

namespace AddonBuilder
{
    class ConfigSectionKeyExtension : Binding
    {
        static string toolsPath = SteamHelper.Instance().Arma3ToolsPath;
        static AddonBuilderConfigurationSection _builderSettings = (AddonBuilderConfigurationSection)ConfigurationManager.GetSection("addonBuilderSettings");

        public ConfigSectionKeyExtension(string path) : base(path)
        {
            Initialize();
        }

        void Initialize()
        {
            var suffix = _builderSettings[this.Path.Path];
            // The path is cleared so the binding yields the Source string itself rather than a
            // property of it. OneTime is used because the value is never updated.
            this.Path.Path = null;
            this.Source = toolsPath+suffix;
            this.Mode = BindingMode.OneTime;
        }
    }
}
