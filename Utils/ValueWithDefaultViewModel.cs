/*
 * Keeps a setting's user-chosen value and its default side by side, with IsDefault saying which
 * one applies. Each setter stores its value and raises PropertyChanged under that property's name,
 * even when the value is unchanged.
 */
using System.ComponentModel;

namespace Utils
{
    /// <summary>
    /// A setting that either uses its computed default or a value the user chose; IsDefault picks
    /// which.
    /// </summary>
    public class ValueWithDefaultViewModel<T> : INotifyPropertyChanged
    {
        private bool _isDefault;
        private T _value;
        private T _defaultValue;

        public event PropertyChangedEventHandler PropertyChanged;

        public bool IsDefault
        {
            get => _isDefault;
            // Switching the flag leaves both values untouched, so turning IsDefault off again
            // brings back the user's earlier value.
            set { _isDefault = value; OnPropertyChanged(nameof(IsDefault)); }
        }

        public T Value
        {
            get => _value;
            set { _value = value; OnPropertyChanged(nameof(Value)); }
        }

        public T DefaultValue
        {
            get => _defaultValue;
            set { _defaultValue = value; OnPropertyChanged(nameof(DefaultValue)); }
        }

        private void OnPropertyChanged(string name)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
        }
    }
}
