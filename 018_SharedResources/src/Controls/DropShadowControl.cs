/*
 * Declares a lookless control with one Dock dependency property, which reads as Dock.Left until
 * set; its appearance comes from whatever template is applied.
 */
using System.Windows;
using System.Windows.Controls;

namespace SharedResources.Controls
{
    public class DropShadowControl : Control
    {
        /// <summary>
        /// Plain PropertyMetadata is used, so bindings to Dock default to one-way.
        /// </summary>
        public static readonly DependencyProperty DockProperty = 
            DependencyProperty.Register(nameof(Dock), propertyType: typeof(Dock), ownerType: typeof(DropShadowControl), typeMetadata:
                new PropertyMetadata(Dock.Left));

        public Dock Dock
        {
            get => (Dock)GetValue(DockProperty);
            set => SetValue(DockProperty, value);
        }
    }
}
