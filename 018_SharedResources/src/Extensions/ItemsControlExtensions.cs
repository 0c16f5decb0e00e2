using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace SharedResources.Extensions
{
    public static class ItemsControlExtensions
    {
        /// <summary>
        /// The data item whose container (e.g. ListBoxItem) lies under the point, given in the
        /// control's coordinates; null when the point hits no such container.
        /// </summary>
        public static object GetObjectAtPoint<TItemContainer>(this ItemsControl control, Point point)
            where TItemContainer : DependencyObject
        {
            var hit = control.InputHitTest(point) as DependencyObject;
            while (hit != null && hit != control && !(hit is TItemContainer))
            {
                hit = hit is Visual ? VisualTreeHelper.GetParent(hit) : LogicalTreeHelper.GetParent(hit);
            }

            if (!(hit is TItemContainer))
            {
                return null;
            }

            var item = control.ItemContainerGenerator.ItemFromContainer(hit);
            return item == DependencyProperty.UnsetValue ? null : item;
        }
    }
}
