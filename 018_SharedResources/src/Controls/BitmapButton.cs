/*
 * Declares a button primitive that carries a normal-state image, a hover image and an explicit
 * image width and height, all as dependency properties so they can be set in XAML, bound or
 * styled. The class holds no logic of its own. Nothing here switches between the two images, so
 * whatever template renders the button has to read these properties. Each CLR property is a thin
 * wrapper over GetValue and SetValue on its registered property.
 */
using System.Windows;
using System.Windows.Controls.Primitives;
using System.Windows.Media;

namespace SharedResources.Controls
{
    public class BitmapButton : ButtonBase
    {
        public static readonly DependencyProperty NormalImageProperty = DependencyProperty.Register
        (
            "NormalImage",
            typeof(ImageSource),
            typeof(BitmapButton),
            new PropertyMetadata(null)
        );

        public static readonly DependencyProperty HoverImageProperty = DependencyProperty.Register
        (
            "HoverImage",
            typeof(ImageSource),
            typeof(BitmapButton),
            new PropertyMetadata(null)
        );

        /// <summary>
        /// The 0.0 default differs from the NaN that FrameworkElement.Width and Height use to mean
        /// automatic size.
        /// </summary>
        public static readonly DependencyProperty ImageWidthProperty = DependencyProperty.Register
        (
            "ImageWidth",
            typeof(double),
            typeof(BitmapButton),
            new PropertyMetadata(0.0)
        );

        public static readonly DependencyProperty ImageHeightProperty = DependencyProperty.Register
        (
            "ImageHeight",
            typeof(double),
            typeof(BitmapButton),
            new PropertyMetadata(0.0)
        );

        public ImageSource NormalImage
        {
            get { return (ImageSource) this.GetValue(NormalImageProperty); }
            set { this.SetValue(NormalImageProperty, value); }
        }

        public ImageSource HoverImage
        {
            get { return (ImageSource)this.GetValue(HoverImageProperty); }
            set { this.SetValue(HoverImageProperty, value); }
        }

        public double ImageWidth
        {
            get { return (double) this.GetValue(ImageWidthProperty); }
            set { this.SetValue(ImageWidthProperty, value); }
        }

        public double ImageHeight
        {
            get { return (double)this.GetValue(ImageHeightProperty); }
            set { this.SetValue(ImageHeightProperty, value); }
        }
    }
}
