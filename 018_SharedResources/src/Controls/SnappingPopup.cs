using System;
using System.Windows;
using System.Windows.Controls.Primitives;

namespace SharedResources
{
    /// <summary>
    /// A popup that stays snapped to its placement target: while open, it is placed again whenever
    /// the target's window moves or is resized (a plain Popup keeps its first screen position).
    /// </summary>
    public class SnappingPopup : Popup
    {
        private Window _window;

        protected override void OnOpened(EventArgs e)
        {
            base.OnOpened(e);
            _window = PlacementTarget == null ? null : Window.GetWindow(PlacementTarget);
            if (_window != null)
            {
                _window.LocationChanged += WindowOnMoved;
                _window.SizeChanged += WindowOnMoved;
            }
        }

        protected override void OnClosed(EventArgs e)
        {
            if (_window != null)
            {
                _window.LocationChanged -= WindowOnMoved;
                _window.SizeChanged -= WindowOnMoved;
                _window = null;
            }

            base.OnClosed(e);
        }

        private void WindowOnMoved(object sender, EventArgs e)
        {
            // A change of offset makes the popup compute its placement again.
            var offset = HorizontalOffset;
            HorizontalOffset = offset + 1;
            HorizontalOffset = offset;
        }
    }
}
