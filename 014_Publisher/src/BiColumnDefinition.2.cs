/*
 * A grid column that raises OnWidthChanged after the base handling whenever its Width dependency
 * property changes, so that code can react to column resizing.
 */
using System.Windows;
using System.Windows.Controls;

using Utils;

namespace Publisher
{
    /// <summary>
    /// <see cref="ColumnDefinition"/> with changed width notification for intercepting
    /// </summary>
    public class BiColumnDefinition : ColumnDefinition
    {
        public event System.EventHandler OnWidthChanged;

        protected override void OnPropertyChanged(DependencyPropertyChangedEventArgs e)
        {
            base.OnPropertyChanged(e);
            if (e.Property == WidthProperty)
            {
                OnWidthChanged.Raise(this);
            }
        }
    }
}
