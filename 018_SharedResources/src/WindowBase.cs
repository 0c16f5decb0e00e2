using System;
using System.ComponentModel;
using System.Windows;

namespace SharedResources
{
    /// <summary>
    /// A window that restores its placement from a settings entry when it opens and writes it back
    /// when it closes. A derived window picks the entry in InitPlacement; without one nothing is
    /// restored or kept.
    /// </summary>
    public class WindowBase : Window
    {
        protected WindowPlacementRef _PlacementSetting;

        public WindowBase()
        {
            SourceInitialized += OnSourceInitialized;
            Closing += OnClosing;
        }

        protected virtual void InitPlacement()
        {
        }

        private void OnSourceInitialized(object sender, EventArgs e)
        {
            InitPlacement();
            var placement = _PlacementSetting?.Placement;
            if (placement == null || placement.Right <= placement.Left || placement.Bottom <= placement.Top)
                return;

            WindowStartupLocation = WindowStartupLocation.Manual;
            Left = placement.Left;
            Top = placement.Top;
            Width = placement.Right - placement.Left;
            Height = placement.Bottom - placement.Top;
            if (placement.IsMaximized)
                WindowState = WindowState.Maximized;
        }

        private void OnClosing(object sender, CancelEventArgs e)
        {
            if (_PlacementSetting == null || e.Cancel)
                return;

            var bounds = RestoreBounds;
            if (bounds.IsEmpty)
                return;

            _PlacementSetting.Placement = new WindowPlacementData
            {
                Left = (int)bounds.Left,
                Top = (int)bounds.Top,
                Right = (int)bounds.Right,
                Bottom = (int)bounds.Bottom,
                IsMaximized = WindowState == WindowState.Maximized
            };
        }
    }
}
