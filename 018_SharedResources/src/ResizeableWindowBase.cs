/*
 * Replaces the native caption with custom chrome: the window handles non-client hit testing
 * itself, so its borders resize the window and its header area drags it. At source initialization
 * the caption style is removed and a message hook is installed. The saved placement from
 * LoadPlacementSettings is clamped to the nearest monitor's work area and then applied. On
 * closing, the normal-position rectangle is padded up to the minimum size and passed to
 * SavePlacementSettings. Border and caption sizes in device pixels depend on the transform
 * captured in OnApplyTemplate and are computed on Loaded; until then they stay zero and every hit
 * test reports NOWHERE.
 */
using log4net;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interop;
using System.Windows.Media;
using SharedResources;
using Point = System.Windows.Point;
using Size = System.Windows.Size;
using Utils;

namespace SharedResources
{
    public class ResizeableWindowBase : Window
    {
        /// <summary>
        /// Combined so that SetWindowPos only makes a changed frame style take effect, without
        /// moving, sizing, reordering or activating the window.
        /// </summary>
        private static readonly int SwpFlags = NativeMethods.SetWindowPosFlags.FRAMECHANGED |
                                               NativeMethods.SetWindowPosFlags.NOSIZE |
                                               NativeMethods.SetWindowPosFlags.NOMOVE |
                                               NativeMethods.SetWindowPosFlags.NOZORDER |
                                               NativeMethods.SetWindowPosFlags.NOOWNERZORDER |
                                               NativeMethods.SetWindowPosFlags.NOACTIVATE;

        /// <summary>
        /// If a subclass or template leaves Header unset, OnApplyTemplate fills it from the
        /// template part PART_Header. Its ActualHeight becomes the caption height used in hit
        /// testing.
        /// </summary>
        public static readonly DependencyProperty HeaderProperty =
            D.Register<Control, ResizeableWindowBase>(nameof(Header));

        /// <summary>
        /// Indexed [vertical, horizontal] by the ordinals of the two private enums. For example,
        /// Bottom (2) and Right (2) give BOTTOMRIGHT. The centre cell is NOWHERE, so the interior
        /// is left to WPF.
        /// </summary>
        private static readonly NativeMethods.HitTestSpot[,] HitTestMatrix =
        {
            {
                NativeMethods.HitTestSpot.TOPLEFT,
                NativeMethods.HitTestSpot.TOP,
                NativeMethods.HitTestSpot.TOPRIGHT,
            },
            {
                NativeMethods.HitTestSpot.LEFT,
                NativeMethods.HitTestSpot.NOWHERE,
                NativeMethods.HitTestSpot.RIGHT,
            },
            {
                NativeMethods.HitTestSpot.BOTTOMLEFT,
                NativeMethods.HitTestSpot.BOTTOM,
                NativeMethods.HitTestSpot.BOTTOMRIGHT,
            },
        };

        /// <summary>
        /// Member order must match the rows of HitTestMatrix, because the ordinal is used as the
        /// index.
        /// </summary>
        private enum VerticalSide
        {
            Top,
            Center,
            Bottom
        }
        private enum HorizontalSide
        {
            Left,
            Center,
            Right
        }

        protected bool UserDebugMode { get; set; }

        /// <summary>
        /// Resize-border size in device-independent units, taken from SystemParameters. The
        /// DevicePixels twin is the same value scaled by _toDevice.
        /// </summary>
        private Thickness _borderThickness;
        private Thickness _borderThicknessDevicePixels;
        private double _captionHeight;
        private double _captionHeightDevicePixels;
        /// <summary>
        /// Native handle captured at source initialization and used by GetMonitorMetrics,
        /// OnStateChanged and Unminimize; it is zero before then.
        /// </summary>
        private IntPtr _handle;
        private Matrix _toDevice;

        public Control Header
        {
            get => (Control)GetValue(HeaderProperty);
            set => SetValue(HeaderProperty, value);
        }
        /// <summary>
        /// Stays 1.0 by 1.0, and WorkArea stays empty, unless UpdateWindowPlacement loads non-null
        /// placement data.
        /// </summary>
        protected Size DpiScale { get; private set; }
        protected Size WorkArea { get; private set; }

        public ResizeableWindowBase()
        {
            WorkArea = new Size();
            DpiScale = new Size(1.0, 1.0);
            SourceInitialized += OnSourceInitialized;
            Closing += OnClosing;
        }


        private void OnClosing(object sender, CancelEventArgs cancelEventArgs)
        {
            SavePlacementSettingsInner();

        }

        private void OnSourceInitialized(object sender, EventArgs eventArgs)
        {
            _handle = new WindowInteropHelper(this).Handle;

            if (!(PresentationSource.FromVisual((Visual)sender) is HwndSource hwndSource)) return;

            var style = (uint)NativeMethods.GetWindowLong(hwndSource.Handle, NativeMethods.GetWindowLongFields.GWL_STYLE) &
                        ~NativeMethods.WS.CAPTION;

            NativeMethods.SetWindowLong(hwndSource.Handle, NativeMethods.GetWindowLongFields.GWL_STYLE, (int)style);
            // The hook is installed before the frame change below, so the recalculation that
            // change triggers already goes through WndProc.
            hwndSource.AddHook(WndProc);
            NativeMethods.SetWindowPos(hwndSource.Handle, IntPtr.Zero, 0, 0, 0, 0, SwpFlags);
            // Deferred to Loaded because the header's ActualHeight is only known after layout.
            Loaded += (s, e) => CalculateChromeSizing();

            var metrics = GetMonitorMetrics();
            if (metrics != null)
            {

                // A monitor narrower than MinWidth lowers it to the work area minus 10. For
                // example, a 1200-pixel work area and a MinWidth of 1280 give a MinWidth of 1190.
                if (metrics.WorkArea.Width < MinWidth)
                {
                    MinWidth = metrics.WorkArea.Width - 10;
                }
                if (metrics.WorkArea.Height < MinHeight)
                {
                    MinHeight = metrics.WorkArea.Height - 10;
                }
                var wp = NativeMethods.GetWindowPlacement(hwndSource.Handle);
                // Keeps the current normal rectangle on the nearest monitor's work area before it
                // is written back.
                KeepWindowInBounds(ref wp);

                NativeMethods.SetWindowPlacement(hwndSource.Handle, ref wp);

                // When Platform.IsProton returns true, a fixed size and position are used and the
                // placement is not copied into the WPF properties.
                if (Platform.IsProton())
                {
                    Height = 800; Width = 1028; Top = 50; Left = 50;
                    return;
                }
                // Converts device pixels to WPF units with the diagonal of the transform. At 150%
                // scaling M22 is 1/1.5, so a 900-pixel height becomes 600.
                var fromDevice = hwndSource.CompositionTarget.TransformFromDevice;
                Height = wp.rcNormalPosition.Height * fromDevice.M22;
                Width = wp.rcNormalPosition.Width * fromDevice.M11;
                Top = wp.rcNormalPosition.top * fromDevice.M22;
                Left = wp.rcNormalPosition.left * fromDevice.M11;
            }
        }

        /// <summary>
        /// base.OnSourceInitialized raises SourceInitialized, so the handler above (style, hook,
        /// clamping) runs before the saved placement is applied.
        /// </summary>
        protected override void OnSourceInitialized(EventArgs e)
        {
            base.OnSourceInitialized(e);
            UpdateWindowPlacement();
        }

        /// <summary>
        /// The default returns null, which makes UpdateWindowPlacement return without changing
        /// anything.
        /// </summary>
        protected virtual WindowPlacementData LoadPlacementSettings()
        {
            return null;
        }

        protected virtual void SavePlacementSettings(WindowPlacementData placementData)
        {
        }

        /// <summary>
        /// Any exception is swallowed, so a failure while saving never interrupts the close.
        /// </summary>
        private void SavePlacementSettingsInner()
        {
            try
            {

                var windowPlacement = NativeMethods.GetWindowPlacement(new WindowInteropHelper(this).Handle);
                // Pads a rectangle smaller than the minimum from its left/top edge. With left 100,
                // width 300 and MinWidth 400, right becomes 500.
                if (windowPlacement.rcNormalPosition.Width < MinWidth)
                {
                    windowPlacement.rcNormalPosition.right =
                        (int)(windowPlacement.rcNormalPosition.left + MinWidth);
                }
                if (windowPlacement.rcNormalPosition.Height < MinHeight)
                {
                    windowPlacement.rcNormalPosition.bottom =
                        (int)(windowPlacement.rcNormalPosition.top + MinHeight);
                }

                WindowPlacementData placementData =
                                WindowPlacementData.FromWindowPlacement(windowPlacement);
                SavePlacementSettings(placementData);
            }
            catch (Exception)
            {

            }
        }

        /// <summary>
        /// Receives the device scale factors. It is called only when a placement was loaded and the
        /// window has a composition target.
        /// </summary>
        protected virtual void UpdateWindowConstraints(double dpiScaleX, double dpiScaleY)
        {

        }

        private void UpdateWindowPlacement()
        {
            try
            {
                var placementData = LoadPlacementSettings();
                if (placementData == null)
                {
                    return;
                }

                var source = PresentationSource.FromVisual(this);
                if (source != null && source.CompositionTarget != null)
                {
                    // Records the device scale. At 125% scaling both components are 1.25.
                    DpiScale = new Size(source.CompositionTarget.TransformToDevice.M11, source.CompositionTarget.TransformToDevice.M22);
                    UpdateWindowConstraints(source.CompositionTarget.TransformToDevice.M11,
                        source.CompositionTarget.TransformToDevice.M22);
                }

                var windowHelper = new WindowInteropHelper(this);
                var hwnd = windowHelper.Handle;
                var metrics = GetMonitorMetrics();
                if (metrics != null)
                {

                    if (metrics.WorkArea.Width < MinWidth)
                    {
                        MinWidth = metrics.WorkArea.Width - 10;
                    }
                    if (metrics.WorkArea.Height < MinHeight)
                    {
                        MinHeight = metrics.WorkArea.Height - 10;
                    }

                    WorkArea = new Size(metrics.WorkArea.Width, metrics.WorkArea.Height);


                }

                var windowPlacement = WindowPlacementData.ToWindowPlacement(placementData);
                KeepWindowInBounds(ref windowPlacement);
                // Flags 0 lets SetWindowPos both move and size the window, to the clamped
                // rectangle in device pixels. The maximized state is applied afterwards, so the
                // normal rectangle is the one restored from.
                NativeMethods.SetWindowPos(hwnd, IntPtr.Zero,
                    windowPlacement.rcNormalPosition.left,
                    windowPlacement.rcNormalPosition.top,
                    windowPlacement.rcNormalPosition.Width,
                    windowPlacement.rcNormalPosition.Height,
                    0);
                WindowState = (placementData.IsMaximized ? WindowState.Maximized : WindowState.Normal);

            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Clamps horizontally, then vertically, in device pixels. For a work area with X 0 and
        /// width 1920 and a 400-wide window at left 1800: right becomes 2200 and is clipped to
        /// 1920, then left moves to max(1920-400, 0) = 1520, which keeps the width. A 2500-wide
        /// window at left 100 ends as 0 to 1920. The last check in each axis also pulls the edge
        /// back far enough to leave MinWidth or MinHeight before the work-area edge.
        /// </summary>
        private void KeepWindowInBounds(ref NativeMethods.WINDOWPLACEMENT wp)
        {
            var metrics = GetMonitorMetricsForRectangle(wp.rcNormalPosition);
            if (metrics == null)
            {
                return;
            }

            int windowWidth = wp.rcNormalPosition.Width;
            int windowHeight = wp.rcNormalPosition.Height;
            int width = (int)MinWidth;
            int height = (int)MinHeight;

            if (wp.rcNormalPosition.left < metrics.WorkArea.X)
            {
                wp.rcNormalPosition.left = metrics.WorkArea.X;
            }

            // Rebuilding right from the possibly moved left keeps the original width before
            // clipping.
            wp.rcNormalPosition.right = wp.rcNormalPosition.left + windowWidth;

            if (wp.rcNormalPosition.right > metrics.WorkArea.X + metrics.WorkArea.Width)
            {
                wp.rcNormalPosition.right = metrics.WorkArea.X + metrics.WorkArea.Width;
            }

            if (wp.rcNormalPosition.left - metrics.WorkArea.X + windowWidth > metrics.WorkArea.Width)
            {
                wp.rcNormalPosition.left = Math.Max(metrics.WorkArea.X + metrics.WorkArea.Width - windowWidth, metrics.WorkArea.X);
            }

            if (wp.rcNormalPosition.left - metrics.WorkArea.X + width > metrics.WorkArea.Width)
            {
                wp.rcNormalPosition.left = Math.Max(metrics.WorkArea.X + metrics.WorkArea.Width - width, metrics.WorkArea.X);
            }

            if (wp.rcNormalPosition.top < metrics.WorkArea.Y)
            {
                wp.rcNormalPosition.top = metrics.WorkArea.Y;
            }

            wp.rcNormalPosition.bottom = wp.rcNormalPosition.top + windowHeight;

            if (wp.rcNormalPosition.bottom > metrics.WorkArea.Y + metrics.WorkArea.Height)
            {
                wp.rcNormalPosition.bottom = metrics.WorkArea.Y + metrics.WorkArea.Height;
            }

            if (wp.rcNormalPosition.top - metrics.WorkArea.Y + windowHeight > metrics.WorkArea.Height)
            {
                wp.rcNormalPosition.top = Math.Max(metrics.WorkArea.Y + metrics.WorkArea.Height - windowHeight, metrics.WorkArea.Y);
            }

            if (wp.rcNormalPosition.top - metrics.WorkArea.Y + height > metrics.WorkArea.Height)
            {
                wp.rcNormalPosition.top = Math.Max(metrics.WorkArea.Y + metrics.WorkArea.Height - height, metrics.WorkArea.Y);
            }
        }

        /// <summary>
        /// WM_NCCALCSIZE is answered without touching the proposed rectangle, so the client area
        /// covers the whole window and no native frame remains. Hit tests are handled only when
        /// they hit something; NOWHERE falls through to WPF. Activation messages go to
        /// DefWindowProc with lParam -1, so default handling does not repaint the non-client area.
        /// WM_ACTIVATE stays unhandled, so WPF still processes it. WM_GETMINMAXINFO is edited in
        /// place and then left to default processing.
        /// </summary>
        private IntPtr WndProc(IntPtr hwnd, int msg, IntPtr wParam, IntPtr lParam, ref bool handled)
        {
            var result = IntPtr.Zero;
            switch ((NativeMethods.WindowsMessage)msg)
            {
                case NativeMethods.WindowsMessage.WM_NCCALCSIZE:
                    handled = true;
                    result = new IntPtr(NativeMethods.WVR.REDRAW); break;
                case NativeMethods.WindowsMessage.WM_NCHITTEST:
                    if (IntPtr.Zero == result)
                    {
                        var hitTestSpot = HitTest(hwnd, lParam);
                        result = new IntPtr((int)hitTestSpot);
                        handled = hitTestSpot != NativeMethods.HitTestSpot.NOWHERE;
                    }
                    break;
                case NativeMethods.WindowsMessage.WM_NCACTIVATE:
                    result = NativeMethods.DefWindowProc(hwnd, NativeMethods.WindowsMessage.WM_NCACTIVATE, wParam,
                        new IntPtr(-1));
                    handled = true;
                    break;
                case NativeMethods.WindowsMessage.WM_ACTIVATE:
                    result = NativeMethods.DefWindowProc(hwnd, NativeMethods.WindowsMessage.WM_ACTIVATE, wParam,
                        new IntPtr(-1));
                    break;
                case NativeMethods.WindowsMessage.WM_GETMINMAXINFO:
                    HandleGetMinMaxInfo(hwnd, lParam);
                    handled = false;
                    break;
                case NativeMethods.WindowsMessage.WM_NCPAINT:
                    break;
            }

            return result;
        }

        /// <summary>
        /// The point comes from lParam in screen pixels. AdjustWindowRectEx on an empty rectangle
        /// gives a non-positive top, which sets how far below the window's top edge the caption
        /// test starts.
        /// </summary>
        private NativeMethods.HitTestSpot HitTest(IntPtr hwnd, IntPtr lParam)
        {
            var point = NativeMethods.GetPointFromLParam(lParam);

            NativeMethods.GetWindowRect(hwnd, out var currentWindowRect);

            var nonstyledWindowRect = new NativeMethods.RECT();
            NativeMethods.AdjustWindowRectEx(ref nonstyledWindowRect,
                NativeMethods.WS.SYSMENU | NativeMethods.WS.GROUP | NativeMethods.WS.TABSTOP,
                false,
                NativeMethods.WS_EX.None);

            // Classifies the point into bands; GetHitTestSpot then maps the bands to a spot.
            var partOfWindowContainingMouse = this.CalculatePartOfWindowContainingMouse(point, currentWindowRect, nonstyledWindowRect);
            bool isMouseOverCaption = partOfWindowContainingMouse.Item1;
            var verticalSide = partOfWindowContainingMouse.Item2;
            var horizontalSide = partOfWindowContainingMouse.Item3;

            var hitTestSpot = GetHitTestSpot(isMouseOverCaption, horizontalSide, verticalSide);

            // Inside the caption band, the point is made window-relative and converted to WPF
            // units before InputHitTest. Any Button or ContentElement at or above the hit element
            // returns NOWHERE, so those controls get the click instead of a drag. A ContentElement
            // returns before VisualTreeHelper.GetParent is asked for its parent.
            if (hitTestSpot == NativeMethods.HitTestSpot.CAPTION)
            {
                var source = PresentationSource.FromVisual(this);
                Trace.Assert(source != null);
                Trace.Assert(source.CompositionTarget != null);
                var fromDevice = source.CompositionTarget.TransformFromDevice;

                point.Offset(-1 * currentWindowRect.left, -1 * currentWindowRect.top);
                point.X = point.X * fromDevice.M11;
                point.Y = point.Y * fromDevice.M22;
                var inputElement = InputHitTest(point);
                if (inputElement != null)
                {
                    for (var depObj = inputElement as DependencyObject;
                         depObj != null;
                         depObj = VisualTreeHelper.GetParent(depObj))
                    {
                        if (depObj is ContentElement || depObj is Button)
                        {
                            return NativeMethods.HitTestSpot.NOWHERE;
                        }
                    }
                }
            }

            // When maximized, every resize spot becomes NOWHERE, but the caption still drags.
            if (WindowState == WindowState.Maximized)
            {
                if (hitTestSpot != NativeMethods.HitTestSpot.CAPTION && hitTestSpot != NativeMethods.HitTestSpot.NOWHERE)
                {
                    hitTestSpot = NativeMethods.HitTestSpot.NOWHERE;
                }
            }

            return hitTestSpot;
        }
        private Tuple<bool, VerticalSide, HorizontalSide>
                CalculatePartOfWindowContainingMouse(Point point, NativeMethods.RECT currentWindowRect, NativeMethods.RECT nonstyledWindowRect)
        {
            var horizontalSide = HorizontalSide.Center;
            var verticalSide = VerticalSide.Center;

            // Because nonstyledWindowRect.top is zero or negative, this is true for points at
            // least that many pixels below the window's top. For example, with -3, rows from top+3
            // downward qualify.
            var isMouseOverCaption = point.Y >= currentWindowRect.top - nonstyledWindowRect.top;
            // The top band is the top border plus the caption height. With a 4-pixel border and a
            // 30-pixel caption it covers rows top to top+33. The casts truncate fractional pixels.
            // Top is tested before bottom, so on a window shorter than both bands the top band
            // wins.
            if (point.Y >= currentWindowRect.top && point.Y < currentWindowRect.top + (int)(_borderThicknessDevicePixels.Top + _captionHeightDevicePixels))

            {
                verticalSide = VerticalSide.Top;
            }
            else if (point.Y < currentWindowRect.bottom && point.Y >= currentWindowRect.bottom - (int)_borderThicknessDevicePixels.Bottom)
            {
                verticalSide = VerticalSide.Bottom;
            }

            // The left border is tested before the right one, with the same truncation as the
            // vertical bands.
            if (point.X >= currentWindowRect.left && point.X < currentWindowRect.left + (int)_borderThicknessDevicePixels.Left)
            {
                horizontalSide = HorizontalSide.Left;
            }
            else if (point.X < currentWindowRect.right && point.X >= currentWindowRect.right - (int)_borderThicknessDevicePixels.Right)
            {
                horizontalSide = HorizontalSide.Right;
            }

            return Tuple.Create(isMouseOverCaption, verticalSide, horizontalSide);
        }
        private static NativeMethods.HitTestSpot GetHitTestSpot(
            bool isMouseOverCaption,
            HorizontalSide horizontalSide,
            VerticalSide verticalSide)
        {
            // CAPTION needs the horizontal centre. Top with Left still gives TOPLEFT, so the
            // caption's corners resize rather than drag.
            if (isMouseOverCaption && horizontalSide == HorizontalSide.Center && verticalSide == VerticalSide.Top)
            {
                return NativeMethods.HitTestSpot.CAPTION;
            }
            return HitTestMatrix[(int)verticalSide, (int)horizontalSide];
        }

        private void CalculateChromeSizing()
        {
            _borderThickness = new Thickness(SystemParameters.ResizeFrameVerticalBorderWidth,
                SystemParameters.ResizeFrameHorizontalBorderHeight,
                SystemParameters.ResizeFrameVerticalBorderWidth,
                SystemParameters.ResizeFrameHorizontalBorderHeight);



            _captionHeight = Header == null ? 0 : Header.ActualHeight;

            // _toDevice must already be set by OnApplyTemplate. At 1.5 scale, a 32-unit caption
            // becomes 48 device pixels.
            _borderThicknessDevicePixels = new Thickness(
                _toDevice.M11 * _borderThickness.Left,
                _toDevice.M22 * _borderThickness.Top,
                _toDevice.M11 * _borderThickness.Right,
                _toDevice.M22 * _borderThickness.Bottom);
            _captionHeightDevicePixels = _toDevice.M22 * _captionHeight;

        }

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();

            // Throws if the template is applied before the window has a presentation source,
            // because _toDevice is read from it.
            var source = PresentationSource.FromVisual(this);
            if (source == null || source.CompositionTarget == null)
            {
                throw new InvalidOperationException();
            }

            if (Header == null)
            {
                Header = (Control)GetTemplateChild("PART_Header");
            }
            _toDevice = source.CompositionTarget.TransformToDevice;
        }

        /// <summary>
        /// Only entering the maximized state does anything. The border is removed and the window is
        /// positioned on the current monitor's work-area rectangle.
        /// </summary>
        protected override void OnStateChanged(EventArgs e)
        {
            base.OnStateChanged(e);
            if (WindowState != WindowState.Maximized)
            {
                return;
            }

            BorderThickness = new Thickness(0);
            var metrics = GetMonitorMetrics();
            if (metrics != null)
            {

                NativeMethods.SetWindowPos(_handle, new IntPtr(-2),
                    metrics.WorkArea.X, metrics.WorkArea.Y,
                    metrics.WorkArea.Width, metrics.WorkArea.Height,
                    64);
            }
        }

        private MonitorMetrics GetMonitorMetrics()
        {
            return GetMonitorMetricsForWindow(_handle);
        }

        /// <summary>
        /// MONITOR_DEFAULTTONEAREST picks the closest monitor for an off-screen window. A zero
        /// monitor handle yields null, which callers treat as "skip the adjustment".
        /// </summary>
        private static MonitorMetrics GetMonitorMetricsForWindow(IntPtr windowHandle)
        {
            var monitor = NativeMethods.MonitorFromWindow(windowHandle,
                NativeMethods.MonitorOptions.MONITOR_DEFAULTTONEAREST);
            if (monitor == IntPtr.Zero)
            {
                return null;
            }

            return GetMonitorMetrics(monitor);
        }

        private static MonitorMetrics GetMonitorMetricsForRectangle(NativeMethods.RECT rectangle)
        {
            var rect = rectangle;
            var monitor = NativeMethods.MonitorFromRect(ref rect,
                NativeMethods.MonitorOptions.MONITOR_DEFAULTTONEAREST);
            if (monitor == IntPtr.Zero)
            {
                return null;
            }

            return GetMonitorMetrics(monitor);
        }

        /// <summary>
        /// Converts the monitor and work-area RECTs (left, top, right, bottom) into
        /// origin-plus-size Int32Rects, using absolute differences for the width and height.
        /// </summary>
        private static MonitorMetrics GetMonitorMetrics(IntPtr monitorHandle)
        {
            var monitorInfo = new NativeMethods.MONITORINFO();
            NativeMethods.GetMonitorInfo(monitorHandle, monitorInfo);
            var workAreaRect = new Int32Rect(monitorInfo.rcWork.left, monitorInfo.rcWork.top,
                Math.Abs(monitorInfo.rcWork.right - monitorInfo.rcWork.left), Math.Abs(monitorInfo.rcWork.bottom - monitorInfo.rcWork.top));
            var monitorRect = new Int32Rect(monitorInfo.rcMonitor.left, monitorInfo.rcMonitor.top,
                Math.Abs(monitorInfo.rcMonitor.right - monitorInfo.rcMonitor.left), Math.Abs(monitorInfo.rcMonitor.bottom - monitorInfo.rcMonitor.top));

            return new MonitorMetrics
            {
                WorkArea = workAreaRect,
                MonitorArea = monitorRect
            };
        }

        private class MonitorMetrics
        {
            public Int32Rect WorkArea { get; set; }
            public Int32Rect MonitorArea { get; set; }
        }
        private void HandleGetMinMaxInfo(IntPtr hwnd, IntPtr lParam)
        {
            var minMaxInfo = (NativeMethods.MINMAXINFO)Marshal.PtrToStructure(lParam, typeof(NativeMethods.MINMAXINFO));
            var monitorContainingApplication = NativeMethods.MonitorFromWindow(hwnd, NativeMethods.MonitorOptions.MONITOR_DEFAULTTONEAREST);
            if (monitorContainingApplication != IntPtr.Zero)
            {
                var metrics = GetMonitorMetrics(monitorContainingApplication);

                // ptMaxPosition is relative to the monitor, so it is the work-area offset. With a
                // 60-pixel taskbar on the left of a 1920-wide monitor at X 0, X is 60 and
                // ptMaxSize.X is 1920 - 60 = 1860.
                minMaxInfo.ptMaxPosition.X = Math.Abs(metrics.WorkArea.X - metrics.MonitorArea.X);
                minMaxInfo.ptMaxPosition.Y = Math.Abs(metrics.WorkArea.Y - metrics.MonitorArea.Y);

                minMaxInfo.ptMaxSize.X = Math.Abs(metrics.MonitorArea.X + metrics.MonitorArea.Width - metrics.WorkArea.X);
                minMaxInfo.ptMaxSize.Y = Math.Abs(metrics.MonitorArea.Y + metrics.MonitorArea.Height - metrics.WorkArea.Y);

                if (WindowState == WindowState.Maximized)
                {
                    minMaxInfo.ptMaxTrackSize.X = minMaxInfo.ptMaxSize.X;
                    minMaxInfo.ptMaxTrackSize.Y = minMaxInfo.ptMaxSize.Y;

                    // Only while maximized do the tracking limits follow the maximum size and get
                    // the auto-hide inset.
                    minMaxInfo = AdjustWorkingAreaForAutoHide(monitorContainingApplication, minMaxInfo);
                }
            }

            // The edited structure is written back into the message's buffer so that default
            // processing sees it.
            Marshal.StructureToPtr(minMaxInfo, lParam, true);
        }
        private static NativeMethods.MINMAXINFO AdjustWorkingAreaForAutoHide(IntPtr monitorContainingApplication, NativeMethods.MINMAXINFO minMaxInfo)
        {
            // Looks up the taskbar window and continues only if the taskbar is on the window's
            // monitor and has the auto-hide bit in its state.
            var taskbarHwnd = NativeMethods.FindWindow("Shell_TrayWnd", null);
            var monitorWithTaskbarOnIt = NativeMethods.MonitorFromWindow(taskbarHwnd, NativeMethods.MonitorOptions.MONITOR_DEFAULTTONEAREST);

            if (!monitorContainingApplication.Equals(monitorWithTaskbarOnIt))
            {
                return minMaxInfo;
            }

            try
            {
                var abd = GetAppBar(taskbarHwnd);
                long taskbarState = (long)NativeMethods.SHAppBarMessage(NativeMethods.AppBarMessages.GetState, ref abd);

                if ((taskbarState & (int)NativeMethods.ABS.AUTOHIDE) != (int)NativeMethods.ABS.AUTOHIDE)
                {
                    return minMaxInfo;
                }

                // Takes 2 pixels off the maximized size on the taskbar's edge. For left and top
                // edges the maximized position also moves in by 2, leaving that strip uncovered.
                switch (GetEdge(abd.rc))
                {
                    case NativeMethods.ABEdge.ABE_LEFT:
                        minMaxInfo.ptMaxPosition.X += 2;
                        minMaxInfo.ptMaxTrackSize.X -= 2;
                        minMaxInfo.ptMaxSize.X -= 2;
                        break;

                    case NativeMethods.ABEdge.ABE_RIGHT:
                        minMaxInfo.ptMaxSize.X -= 2;
                        minMaxInfo.ptMaxTrackSize.X -= 2;
                        break;

                    case NativeMethods.ABEdge.ABE_TOP:
                        minMaxInfo.ptMaxPosition.Y += 2;
                        minMaxInfo.ptMaxTrackSize.Y -= 2;
                        minMaxInfo.ptMaxSize.Y -= 2;
                        break;

                    case NativeMethods.ABEdge.ABE_BOTTOM:
                        minMaxInfo.ptMaxSize.Y -= 2;
                        minMaxInfo.ptMaxTrackSize.Y -= 2;
                        break;

                    default:
                        return minMaxInfo;
                }
            }
            catch (InvalidCastException)
            {
            }

            return minMaxInfo;
        }
        private static NativeMethods.APPBARDATA GetAppBar(IntPtr taskbarHwnd)
        {
            var trayData = new NativeMethods.APPBARDATA();
            // cbSize has to be filled in before SHAppBarMessage reads the structure. The call then
            // fills rc with the taskbar bounds.
            trayData.cbSize = Marshal.SizeOf(trayData);
            trayData.hWnd = taskbarHwnd;
            NativeMethods.SHAppBarMessage(NativeMethods.AppBarMessages.GetTaskbarPos, ref trayData);
            return trayData;
        }
        private static NativeMethods.ABEdge GetEdge(NativeMethods.RECT rc)
        {
            // Infers the edge from the taskbar rectangle. (0,0,60,1080) has top == left and bottom
            // > right, so it is LEFT. (0,0,1920,40) is TOP. (0,1040,1920,1080) has top > left, so
            // it is BOTTOM. (1860,0,1920,1080) falls through to RIGHT.
            if (rc.top == rc.left && rc.bottom > rc.right)
                return NativeMethods.ABEdge.ABE_LEFT;

            if (rc.top == rc.left && rc.bottom < rc.right)
                return NativeMethods.ABEdge.ABE_TOP;

            if (rc.top > rc.left)
                return NativeMethods.ABEdge.ABE_BOTTOM;

            return NativeMethods.ABEdge.ABE_RIGHT;
        }

        public void Unminimize()
        {

            // Uses the handle captured at source initialization, so before then the calls receive
            // a zero handle.
            NativeMethods.ShowWindow(_handle, 9);
            NativeMethods.SetForegroundWindow(_handle);
        }

        public void ForceDisableWindow()
        {
            var windowHelper = new WindowInteropHelper(this);
            // A disabled native window receives no mouse or keyboard input until ForceEnableWindow
            // re-enables it.
            NativeMethods.EnableWindow(windowHelper.Handle, false);
        }

        public void ForceEnableWindow()
        {
            var windowHelper = new WindowInteropHelper(this);
            // Re-enables input and then activates the window, so it takes focus again.
            NativeMethods.EnableWindow(windowHelper.Handle, true);
            Activate();
        }
    }
}
