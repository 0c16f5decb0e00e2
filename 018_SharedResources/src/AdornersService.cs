/*
 * Shows and hides a templated adorner over any UIElement, driven by two attached properties set in
 * XAML or code. Changing Template or IsVisible runs UpdateAdorner with the new value and the other
 * property's current value. UpdateAdorner then adds, re-templates or removes one ControlAdorner
 * per element. That adorner is kept in the ActiveAdorner attached property so later updates can
 * find it. The adorner layer comes from the ForcedDecorator attached property when it is set;
 * otherwise the code searches the element and its logical ancestors.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;

namespace SharedResources
{
    public static class AdornersService
    {
        /// <summary>
        /// Setting Template while IsVisible is still false creates nothing. Setting IsVisible to
        /// true afterwards reads this template and creates the adorner, so the two can be set in
        /// either order.
        /// </summary>
        public static readonly DependencyProperty TemplateProperty =
            DependencyProperty.RegisterAttached("Template", typeof (ControlTemplate), typeof (AdornersService),
                new PropertyMetadata(TemplateChanged));

        public static ControlTemplate GetTemplate(DependencyObject element)
        {
            return (ControlTemplate) element.GetValue(TemplateProperty);
        }

        public static void SetTemplate(DependencyObject element, ControlTemplate value)
        {
            element.SetValue(TemplateProperty, value);
        }

        private static void TemplateChanged(DependencyObject adornedElement, DependencyPropertyChangedEventArgs e)
        {
            UpdateAdorner((UIElement) adornedElement, GetIsVisible(adornedElement), (ControlTemplate) e.NewValue);
        }

        public static readonly DependencyProperty IsVisibleProperty =
            DependencyProperty.RegisterAttached("IsVisible", typeof (bool), typeof (AdornersService),
                new PropertyMetadata(IsVisibleChanged));

        public static bool GetIsVisible(DependencyObject element)
        {
            return (bool) element.GetValue(IsVisibleProperty);
        }

        public static void SetIsVisible(DependencyObject element, bool value)
        {
            element.SetValue(IsVisibleProperty, value);
        }

        /// <summary>
        /// The new value comes from the event args because the stored value and e.NewValue are the
        /// same at this point; the template is read from the element as it currently stands.
        /// </summary>
        private static void IsVisibleChanged(DependencyObject adornedElement, DependencyPropertyChangedEventArgs e)
        {
            UpdateAdorner((UIElement) adornedElement, (bool) e.NewValue, GetTemplate(adornedElement));
        }


        /// <summary>
        /// Holds the adorner this service placed for the element, or null. UpdateAdorner relies on
        /// it to swap the template or remove the adorner later, so it must not be cleared by other
        /// code while the adorner is still in a layer.
        /// </summary>
        public static readonly DependencyProperty ActiveAdornerProperty = DependencyProperty.RegisterAttached(
            "ActiveAdorner", typeof (ControlAdorner), typeof (AdornersService));

        public static void SetActiveAdorner(DependencyObject element, ControlAdorner value)
        {
            element.SetValue(ActiveAdornerProperty, value);
        }

        public static ControlAdorner GetActiveAdorner(DependencyObject element)
        {
            return (ControlAdorner) element.GetValue(ActiveAdornerProperty);
        }


        /// <summary>
        /// Lets a caller choose the AdornerDecorator whose layer hosts the adorner, bypassing the
        /// ancestor search in GetAdornerLayer.
        /// </summary>
        public static readonly DependencyProperty ForcedDecoratorProperty =
            DependencyProperty.RegisterAttached("ForcedDecorator", typeof (AdornerDecorator), typeof (AdornersService),
                new PropertyMetadata(null));

        public static void SetForcedDecorator(DependencyObject element, AdornerDecorator value)
        {
            element.SetValue(ForcedDecoratorProperty, value);
        }

        public static AdornerDecorator GetForcedDecorator(DependencyObject element)
        {
            return (AdornerDecorator) element.GetValue(ForcedDecoratorProperty);
        }

        /// <summary>
        /// Re-reads both attached properties and applies them. This lets a caller retry after an
        /// earlier attempt found no adorner layer, for example once the element is in a loaded
        /// tree.
        /// </summary>
        public static void UpdateAdorner(UIElement adornedElement)
        {
            UpdateAdorner(adornedElement, GetIsVisible(adornedElement), GetTemplate(adornedElement));
        }

        private static AdornerLayer GetAdornerLayer(FrameworkElement subject)
        {
            AdornerLayer result;
            // Climbs the logical Parent chain, not the visual tree. It stops at the first element
            // that has an adorner layer, or returns null when a parent is not a FrameworkElement.
            while ((result = AdornerLayer.GetAdornerLayer(subject)) == null)
            {
                var parent = subject.Parent as FrameworkElement;
                if ((subject = parent) == null)
                    break;
            }

            return result;
        }

        private static void UpdateAdorner(UIElement adornedElement, bool isVisible, ControlTemplate controlTemplate)
        {
            if (isVisible == false)
            {
                // Hiding with an existing adorner detaches its child and removes it from the layer
                // it actually sits in, then returns. Hiding with no adorner falls through and ends
                // up doing nothing below.
                var oldAdorner = GetActiveAdorner(adornedElement);
                if (oldAdorner != null)
                {
                    oldAdorner.Child = null;
                    var parentLayer = (AdornerLayer)oldAdorner.Parent;
                    if (parentLayer != null)
                        parentLayer.Remove(oldAdorner);
                    SetActiveAdorner(adornedElement, null);
                    return;
                }
            }
            var adornerLayer = GetForcedDecorator(adornedElement) != null
                ? GetForcedDecorator(adornedElement).AdornerLayer
                : null;
                
            if (adornerLayer == null)
            {
                adornerLayer = GetAdornerLayer(adornedElement as FrameworkElement);
            }
            
            // No layer is reachable yet, so nothing is added and the element only gets a layout
            // pass. The adorner appears only when a later property change or the public
            // UpdateAdorner call runs again.
            if (adornerLayer == null)
            {
                adornedElement.UpdateLayout();
                return;
            }

            var adornerToUpdate = GetActiveAdorner(adornedElement);
            
            if (adornerToUpdate == null)
            {
                if (controlTemplate != null & isVisible)
                {
                    // The template goes on a new non-focusable Control, so the overlay does not
                    // take keyboard focus from the adorned element.
                    var adorner = new ControlAdorner(adornedElement){ Child = new Control { Template = controlTemplate, Focusable = false}};
                    adornerLayer.Add(adorner);
                    SetActiveAdorner(adornedElement, adorner);
                }
            }
            else
            {
                // Visible with a new template reuses the existing adorner and only swaps its
                // template. A null template while visible removes the adorner and clears
                // ActiveAdorner.
                if (controlTemplate != null & isVisible)
                    adornerToUpdate.Child.Template = controlTemplate;
                else
                {
                    adornerToUpdate.Child = null;
                    adornerLayer.Remove(adornerToUpdate);
                    SetActiveAdorner(adornedElement, null);
                }
            }
        }
    }
}
