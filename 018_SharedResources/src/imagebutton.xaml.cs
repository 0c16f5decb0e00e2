/*
 * Button with separate images for the normal, mouse-over and pressed states plus a Stretch
 * setting, all stored as dependency properties so they can be set from XAML or bindings. When the
 * button loads, any state image still unset falls back to NormalImage, so a button given only
 * NormalImage ends up with it in all three properties.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace SharedResources
{
	/// <summary>
	/// Interaction logic for ImageButton.xaml
	/// </summary>
	public partial class ImageButton : Button
	{
		#region dependency proporties

		public static DependencyProperty MouseOverImageProperty = DependencyProperty.Register("MouseOverImage", typeof(ImageSource), typeof(ImageButton));
		public static DependencyProperty NormalImageProperty = DependencyProperty.Register("NormalImage", typeof(ImageSource), typeof(ImageButton));
		public static DependencyProperty PressedImageProperty = DependencyProperty.Register("PressedImage", typeof(ImageSource), typeof(ImageButton));

		/// <summary>
		/// Defaults to Stretch.None; the three image properties register no metadata, so they start
		/// as null.
		/// </summary>
		public static readonly DependencyProperty ImageStretchProperty =
			DependencyProperty.Register(
				"ImageStretch",
				typeof(Stretch),
				typeof(ImageButton),
				new PropertyMetadata(Stretch.None));

		#endregion

		#region properties

		public ImageSource MouseOverImage
		{
			get
			{
				return (ImageSource)GetValue(MouseOverImageProperty);
			}
			set
			{
				SetValue(MouseOverImageProperty, value);
			}
		}

		public ImageSource NormalImage
		{
			get
			{
				return (ImageSource)GetValue(NormalImageProperty);
			}
			set
			{
				SetValue(NormalImageProperty, value);
			}
		}

		public ImageSource PressedImage
		{
			get
			{
				return (ImageSource)GetValue(PressedImageProperty);
			}
			set
			{
				SetValue(PressedImageProperty, value);
			}
		}

		public Stretch ImageStretch
		{
			get
			{
				return (Stretch)GetValue(ImageStretchProperty);
			}
			set
			{
				SetValue(ImageStretchProperty, value);
			}
		}
		#endregion


		public ImageButton() {
			InitializeComponent();

			// The fallback runs at Loaded rather than in the constructor because values set in the
			// consumer's markup are applied only after construction; it copies NormalImage once,
			// so a later change to NormalImage does not reach the other two.
			Loaded += (s, e) =>
			{

				if (MouseOverImage == null) MouseOverImage = NormalImage;
				if (PressedImage == null) PressedImage = NormalImage;
			};
		}
	}
}
