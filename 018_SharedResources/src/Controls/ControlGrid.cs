/*
 * A Grid that spaces its children by rewriting each child's Margin from one ChildMargin value,
 * leaving gaps between cells but none along the outer edges. It runs when ChildMargin is set
 * through the CLR property and again at the start of every measure pass, so any margin set by hand
 * on a child is overwritten.
 */
using System.Windows;
using System.Windows.Controls;

namespace SharedResources.Controls
{
    public class ControlGrid : Grid
    {
        /// <summary>
        /// AffectsMeasure matters because a change made through binding or a style skips the CLR
        /// setter. The measure pass it triggers still calls UpdateChildMargins.
        /// </summary>
        public static readonly DependencyProperty ChildMarginProperty = DependencyProperty.Register
        (
            "ChildMargin",
            typeof(Thickness),
            typeof(ControlGrid),
            new FrameworkPropertyMetadata(new Thickness(5))
            {
                AffectsMeasure = true,
                AffectsArrange = true
            }
        );

        public Thickness ChildMargin
        {
            get { return (Thickness) this.GetValue(ChildMarginProperty); }
            set
            {
                this.SetValue(ChildMarginProperty, value);
                UpdateChildMargins();
            }
        }

        public void UpdateChildMargins()
        {
            var maxColumns = 0;
            var maxRows = 0;
            // Spans are ignored: a child whose Grid.Row is below the last row keeps its bottom
            // margin even if it spans into the last row.
            foreach(UIElement element in InternalChildren)
            {
                var row = Grid.GetRow(element);
                var column = Grid.GetColumn(element);

                if(row > maxRows) maxRows = row;
                if(column > maxColumns) maxColumns = column;
            }

            foreach(UIElement element in InternalChildren)
            {
                // Elements that are not FrameworkElements still counted toward maxRows and
                // maxColumns above, but they have no Margin to set.
                if(!(element is FrameworkElement)) continue;

                var frameworkElement = ((FrameworkElement)element);

                var row = Grid.GetRow(frameworkElement);
                var column = Grid.GetColumn(frameworkElement);

                // Example with ChildMargin 5 in a 2x2 grid: the child at row 0, column 1 gets left
                // 2.5, top 0, right 0 and bottom 2.5, so two neighbours together leave a 5-unit
                // gap. In a 1x1 grid every side is 0.
                var left = 0.5d;
                var top = 0.5d;
                var right = 0.5d;
                var bottom = 0.5d;

                // Remove unwanted margins

                if(row == 0) top = 0d; // remove top margin for first row
                if(row == maxRows) bottom = 0d; // remove bottom margin for last row

                if(column == 0) left = 0d;
                if(column == maxColumns) right = 0d;

                // Apply new margin
                frameworkElement.Margin = new Thickness(
                    left: ChildMargin.Left * left,
                    top: ChildMargin.Top * top,
                    right: ChildMargin.Right * right,
                    bottom: ChildMargin.Bottom * bottom
                );
            }
        }

        protected override Size MeasureOverride(Size availableSize)
        {
            UpdateChildMargins();

            return base.MeasureOverride(availableSize);
        }
    }
}
