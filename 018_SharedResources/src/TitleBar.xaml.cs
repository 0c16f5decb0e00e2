/*
 * Provides a custom window caption control whose buttons act on the Window that hosts it. When it
 * loads, it finds that window, mirrors its active state, and listens for state changes.
 * UpdateCaptionButtons turns the Show* settings and the window state into the Is*ButtonVisible
 * flags, which the template can bind to. OnApplyTemplate looks up the named template parts and
 * wires their clicks to minimize, maximize/restore and close the owner window.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using Utils;

namespace SharedResources
{
    [TemplatePart(Name = "PART_MinimizeControl", Type = typeof(ButtonBase))]
    [TemplatePart(Name = "PART_RestoreControl", Type = typeof(ButtonBase))]
    [TemplatePart(Name = "PART_MaximizeControl", Type = typeof(ButtonBase))]
    [TemplatePart(Name = "PART_ExitControl", Type = typeof(ButtonBase))]
    [TemplatePart(Name = "PART_CaptionRightControl", Type = typeof(ContentControl))]
    [TemplatePart(Name = "PART_Icon", Type = typeof(UIElement))]
    public class TitleBar : Control
    {
        #region Dependency Properties

        /// <summary>
        /// All three Show* properties share one callback, so changing any of them recomputes the
        /// derived button-visibility flags.
        /// </summary>
        public static readonly DependencyProperty ShowCloseButtonProperty = DependencyProperty.Register(
            "ShowCloseButton", typeof (bool), typeof (TitleBar), new PropertyMetadata(true, PropertyChangedCallback));

        public static readonly DependencyProperty ShowMinimizeButtonProperty = DependencyProperty.Register(
            "ShowMinimizeButton", typeof (bool), typeof (TitleBar), new PropertyMetadata(true, PropertyChangedCallback));

        public static readonly DependencyProperty ShowMaximizeButtonProperty = DependencyProperty.Register(
            "ShowMaximizeButton", typeof (bool), typeof (TitleBar), new PropertyMetadata(false, PropertyChangedCallback));

        public static readonly DependencyProperty TitleProperty = DependencyProperty.Register(
            "Title", typeof (object), typeof (TitleBar));

        public static readonly DependencyProperty ShowWindowIconProperty = D.Register<bool, TitleBar>("ShowWindowIcon");
        public static readonly DependencyProperty RightCaptionButtonsProperty = D.Register<FrameworkElement, TitleBar>("RightCaptionButtons");
        public static readonly DependencyProperty IsMaximizedProperty = D.Register<bool, TitleBar>("IsMaximized");

        public static readonly DependencyProperty IsCaptionMovementEnabledProperty =
            D.Register<bool, TitleBar>("IsCaptionMovementEnabled");

        public static readonly DependencyProperty IsWindowActiveProperty = D.Register<bool, TitleBar>("IsWindowActive");

        /// <summary>
        /// Defaults to 1 when not set.
        /// </summary>
        public static readonly DependencyProperty CaptionGridRowIndexProperty = DependencyProperty.Register(
            "CaptionGridRowIndex", typeof (int), typeof (TitleBar), new PropertyMetadata(1));

        /// <summary>
        /// These three flags are outputs computed by UpdateCaptionButtons, and each call overwrites
        /// them. Values set from outside do not persist past the next recomputation.
        /// </summary>
        public static readonly DependencyProperty IsMinimizeButtonVisibleProperty = DependencyProperty.Register(
            "IsMinimizeButtonVisible", typeof (bool), typeof (TitleBar), new PropertyMetadata(false));

        public static readonly DependencyProperty IsMaximizeButtonVisibleProperty = DependencyProperty.Register(
            "IsMaximizeButtonVisible", typeof (bool), typeof (TitleBar), new PropertyMetadata(false));

        public static readonly DependencyProperty IsRestoreButtonVisibleProperty = DependencyProperty.Register(
            "IsRestoreButtonVisible", typeof (bool), typeof (TitleBar), new PropertyMetadata(false));

        #endregion

        // The default template (Themes/Generic.xaml) is found by this key.
        static TitleBar()
        {
            DefaultStyleKeyProperty.OverrideMetadata(typeof(TitleBar), new FrameworkPropertyMetadata(typeof(TitleBar)));
        }

        public TitleBar()
        {
            // Owner discovery waits for Loaded because before then the control may not be in a
            // window's tree yet.
            Loaded += (bar, arg) =>
                      {
                          // Window.GetWindow returns null when the control is not hosted in a
                          // Window. In that case nothing is subscribed and OwnerWin stays null.
                          OwnerWin = Window.GetWindow(this);

                          if (OwnerWin == null)
                              return;

                          IsWindowActive = OwnerWin.IsActive;

                          OwnerWin.Activated += OnOwnerActivationChanged;
                          OwnerWin.Deactivated += OnOwnerActivationChanged;

                          // Maximize/restore visibility depends on WindowState, so each state
                          // change recomputes the flags.
                          OwnerWin.StateChanged += (sender, args) => UpdateCaptionButtons();

                          UpdateCaptionButtons();
                      };

        }

        public bool IsMinimizeButtonVisible
        {
            get { return (bool) GetValue(IsMinimizeButtonVisibleProperty); }
            private set { SetValue(IsMinimizeButtonVisibleProperty, value); }
        }

        public bool IsMaximizeButtonVisible
        {
            get { return (bool) GetValue(IsMaximizeButtonVisibleProperty); }
            private set { SetValue(IsMaximizeButtonVisibleProperty, value); }
        }

        public bool IsRestoreButtonVisible
        {
            get { return (bool) GetValue(IsRestoreButtonVisibleProperty); }
            set { SetValue(IsRestoreButtonVisibleProperty, value); }
        }

        public bool IsWindowActive
        {
            get { return (bool) GetValue(IsWindowActiveProperty); }
            set { SetValue(IsWindowActiveProperty, value); }
        }

        public bool IsCaptionMovementEnabled
        {
            get { return (bool) GetValue(IsCaptionMovementEnabledProperty); }
            set { SetValue(IsCaptionMovementEnabledProperty, value); }
        }

        public int CaptionGridRowIndex
        {
            get { return (int) GetValue(CaptionGridRowIndexProperty); }
            set { SetValue(CaptionGridRowIndexProperty, value); }
        }

        public bool IsMaximized
        {
            get { return (bool) GetValue(IsMaximizedProperty); }
            set { SetValue(IsMaximizedProperty, value); }
        }

        public FrameworkElement RightCaptionButtons
        {
            get { return (FrameworkElement) GetValue(RightCaptionButtonsProperty); }
            set { SetValue(RightCaptionButtonsProperty, value); }
        }

        public bool ShowCloseButton
        {
            get { return (bool) GetValue(ShowCloseButtonProperty); }
            set { SetValue(ShowCloseButtonProperty, value); }
        }

        public bool ShowMinimizeButton
        {
            get { return (bool) GetValue(ShowMinimizeButtonProperty); }
            set { SetValue(ShowMinimizeButtonProperty, value); }
        }

        public bool ShowMaximizeButton
        {
            get { return (bool) GetValue(ShowMaximizeButtonProperty); }
            set { SetValue(ShowMaximizeButtonProperty, value); }
        }

        /// <summary>
        /// Null until the Loaded handler finds a hosting window. The click handlers and SwitchState
        /// dereference it.
        /// </summary>
        public Window OwnerWin { get; private set; }

        public object Title
        {
            get { return GetValue(TitleProperty); }
            set { SetValue(TitleProperty, value); }
        }

        /// <summary>
        /// Assigned from the template in OnApplyTemplate. A part that is missing, or is not a
        /// ButtonBase, leaves the property null.
        /// </summary>
        public ButtonBase MinimizeControl { get; set; }
        public ButtonBase ExitControl { get; set; }
        public ButtonBase MaximizeControl { get; set; }
        private ButtonBase RestoreControl { get; set; }
        private UIElement IconElement { get; set; }

        public bool ShowWindowIcon
        {
            get { return (bool) GetValue(ShowWindowIconProperty); }
            set { SetValue(ShowWindowIconProperty, value); }
        }

        private static void PropertyChangedCallback(DependencyObject dependencyObject,
                                                    DependencyPropertyChangedEventArgs dependencyPropertyChangedEventArgs)
        {
            var bar = dependencyObject as TitleBar;
            // The cast guards against the callback running for a non-TitleBar object.
            bar?.UpdateCaptionButtons();
        }

        /// <summary>
        /// Example: ShowMaximizeButton true with a Maximized window gives maximize hidden and
        /// restore shown; with a Normal window the reverse. A Minimized window, or no owner yet,
        /// hides both. Minimize visibility simply follows ShowMinimizeButton.
        /// </summary>
        void UpdateCaptionButtons()
        {
            IsMinimizeButtonVisible = ShowMinimizeButton;
            IsMaximizeButtonVisible = ShowMaximizeButton && OwnerWin != null &&
                                      OwnerWin.WindowState == WindowState.Normal;
            IsRestoreButtonVisible = ShowMaximizeButton && OwnerWin != null &&
                                     OwnerWin.WindowState == WindowState.Maximized;
        }

        
        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();

            // FindName returns null for a name the template lacks. Each click handler below is
            // attached only when its part was found.
            MinimizeControl = Template.FindName("PART_MinimizeControl", this) as ButtonBase;
            MaximizeControl = Template.FindName("PART_MaximizeControl", this) as ButtonBase;
            RestoreControl = Template.FindName("PART_RestoreControl", this) as ButtonBase;
            ExitControl = Template.FindName("PART_ExitControl", this) as ButtonBase;
            
            IconElement = Template.FindName("PART_Icon", this) as UIElement;
                 
            
            if (MinimizeControl != null)
                MinimizeControl.Click += (s, e) =>
                                         {
                                             // Uses OwnerWin, which is only set after Loaded found
                                             // a hosting window.
                                             OwnerWin.WindowState = WindowState.Minimized;
                                         };
            
            if (MaximizeControl != null)
                MaximizeControl.Click += (s, e) => 
                                         {
                                             // Maximize and restore share SwitchState, so which
                                             // button is clicked matters less than the current
                                             // WindowState.
                                             SwitchState();
                                         };

            if (RestoreControl != null)
                RestoreControl.Click += (s, e) => 
                                             {
                                                 SwitchState();
                                             };

            if (ExitControl != null)
                ExitControl.Click += (s, e) => 
                                         {
                                             OwnerWin.Close();
                                         };
        }

        void OnOwnerActivationChanged(object sender, EventArgs args)
        {
            // Reads IsActive from the window rather than inferring it from the event, so one
            // handler serves both Activated and Deactivated.
            IsWindowActive = OwnerWin.IsActive;
        }

        private void SwitchState()
        {
            // Normal becomes Maximized and Maximized becomes Normal; a Minimized window matches no
            // case and is left unchanged.
            switch (OwnerWin.WindowState)
            {
                case WindowState.Normal:
                    OwnerWin.WindowState = WindowState.Maximized;
                    break;
                case WindowState.Maximized:
                    OwnerWin.WindowState = WindowState.Normal;
                    break;
            }
        }
    }
}
