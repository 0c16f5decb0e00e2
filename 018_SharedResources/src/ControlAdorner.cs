/*
 * The adorner has at most one Control as its only visual child, and the Child setter keeps the
 * visual tree in step with the field. Layout measures the child against the constraint but reports
 * the adorned element's rendered size, then stretches the child over the whole final rect.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;

namespace SharedResources
{
    /// <summary>
    /// An adorner that shows one Control over the element it adorns, sized to that element.
    /// AdornersService puts a templated Control in it.
    /// </summary>
    public class ControlAdorner : Adorner
    {
        private Control _child;

        public ControlAdorner(UIElement adornedElement) : base(adornedElement)
        {
        }

        public Control Child
        {
            get { return _child; }
            set
            {
                // The old child is detached before the new one is attached, so a replaced Control
                // does not stay a visual child of the adorner.
                if (_child != null)
                    RemoveVisualChild(_child);
                _child = value;
                if (_child != null)
                    AddVisualChild(_child);
            }
        }

        protected override int VisualChildrenCount => _child == null ? 0 : 1;

        protected override Visual GetVisualChild(int index)
        {
            return _child;
        }

        protected override Size MeasureOverride(Size constraint)
        {
            _child?.Measure(constraint);
            return AdornedElement.RenderSize;
        }

        protected override Size ArrangeOverride(Size finalSize)
        {
            _child?.Arrange(new Rect(finalSize));
            return finalSize;
        }
    }
}
