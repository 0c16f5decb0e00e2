/*
 * XAML binding shortcut whose source is always the default user settings object and whose mode is
 * two-way. Edits in the bound control are therefore written back into the setting.
 */
namespace AddonBuilder
{
    using System.Windows.Data;
    using System.Windows.Markup;
    using log4net;
    using Properties;

    internal class SettingBindingExtension : Binding
    {
        #region Constructor

        public SettingBindingExtension()
        {
            this.Initialize();
        }

        public SettingBindingExtension(string path) : base(path)
        {
            this.Initialize();
        }

        #endregion

        private void Initialize()
        {
            this.Source = Settings.Default;
            this.Mode = BindingMode.TwoWay;
        }
    }
}
