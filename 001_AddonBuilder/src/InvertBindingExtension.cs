/*
 * Provides a two-way binding to the application's default Settings whose converter negates boolean
 * values in both directions. A control can show the opposite of a stored flag and write the
 * opposite back. Both constructors share Initialize.
 */
namespace AddonBuilder
{
    using System;
    using System.Globalization;
    using System.Windows.Data;
    using Properties;

    internal class InvertBindingExtension : Binding
    {
        #region Constructor

        public InvertBindingExtension()
        {
            this.Initialize();
        }

        public InvertBindingExtension(string path) : base(path)
        {
            this.Initialize();
        }

        #endregion

        private void Initialize()
        {
            this.Source = Settings.Default;
            this.Mode = BindingMode.TwoWay;
            this.Converter = new InvertConverter();
        }

        private sealed class InvertConverter : IValueConverter
        {
            /// <summary>
            /// Non-boolean values, null included, pass through unchanged in either direction.
            /// </summary>
            public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
            {
                return value is bool ? !(bool)value : value;
            }

            public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
            {
                return value is bool ? !(bool)value : value;
            }
        }
    }
}
