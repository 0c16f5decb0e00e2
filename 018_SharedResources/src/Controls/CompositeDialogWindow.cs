/*
 * Defines a window, derived from ResizeableWindowBase, that exposes three slots as dependency
 * properties: main area, command bar and banner. Each slot holds a FrameworkElement and defaults
 * to null. The static constructor registers the three properties and then overrides the default
 * style key, so the window's look comes from a style keyed by its own type. Whatever template that
 * style supplies decides where each slot is placed.
 */
using System.Windows;

namespace SharedResources.Controls
{
    public class CompositeDialogWindow : ResizeableWindowBase
    {
        public static readonly DependencyProperty MainAreaContentProperty;
        public static readonly DependencyProperty CommandBarContentProperty;
        public static readonly DependencyProperty BannerContentProperty;

        static CompositeDialogWindow()
        {
            MainAreaContentProperty = DependencyProperty.Register
            (
                "MainAreaContent",
                typeof(FrameworkElement),
                typeof(CompositeDialogWindow),
                new PropertyMetadata(null)
            );

            CommandBarContentProperty = DependencyProperty.Register
            (
                "CommandBarContent",
                typeof(FrameworkElement),
                typeof(CompositeDialogWindow),
                new PropertyMetadata(null)
            );

            BannerContentProperty = DependencyProperty.Register
            (
                "BannerContent",
                typeof(FrameworkElement),
                typeof(CompositeDialogWindow),
                new PropertyMetadata(null)
            );

            // Without this override, WPF would look up the implicit style by the base type's key,
            // and a theme style written for CompositeDialogWindow would not be applied.
            FrameworkElement.DefaultStyleKeyProperty.OverrideMetadata(typeof(CompositeDialogWindow),
                new FrameworkPropertyMetadata(typeof(CompositeDialogWindow)));
        }

        /// <summary>
        /// Typed as FrameworkElement, so a slot accepts only elements and not plain data objects.
        /// </summary>
        public FrameworkElement MainAreaContent
        {
            get { return (FrameworkElement) this.GetValue(MainAreaContentProperty); }
            set { this.SetValue(MainAreaContentProperty, value); }
        }

        public FrameworkElement CommandBarContent
        {
            get { return (FrameworkElement)this.GetValue(CommandBarContentProperty); }
            set { this.SetValue(CommandBarContentProperty, value); }
        }

        public FrameworkElement BannerContent
        {
            get { return (FrameworkElement) this.GetValue(BannerContentProperty); }
            set { this.SetValue(BannerContentProperty, value); }
        }
    }
}
