/*
 * Grid column that raises its own event after its Width dependency property changes, letting
 * listeners react to column resizing.
 */
using System;
using System.Windows.Controls;
using Utils;

namespace Publisher
{
    public class BiColumnDefinition : ColumnDefinition
    {
        public event EventHandler OnWidthChanged;

        protected override void OnPropertyChanged(System.Windows.DependencyPropertyChangedEventArgs e)
        {
            base.OnPropertyChanged(e);

            // Changes to any other property only get the base handling.
            if (e.Property == WidthProperty)
            {
                this.OnWidthChanged.Raise(this, null);
            }
        }
    }
}
