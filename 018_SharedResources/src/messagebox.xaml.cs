/*
 * Modal dialog in which each static Show builds an instance, blocks in ShowDialog, then returns
 * _result. A click on the templated Buttons_PART control stores that button's result and closes;
 * any other close goes through the Closing handler, which stores the default for the button set.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.ComponentModel;

namespace SharedResources
{
	/// <summary>
	/// Interaction logic for MessageBox.xaml
	/// </summary>
	[TemplatePart(Name = "Buttons_PART", Type = typeof(MessageBoxButtons))]
	public partial class MessageBox : Window {
		const string Buttons_PART = "Buttons_PART";

		public static MessageBoxResult Show(string message, string caption)
		{
			var mbox = new MessageBox(null, message, caption, MessageBoxButton.OK, MessageBoxImage.None);
			mbox.ShowDialog();
			return mbox._result;
		}

		public static MessageBoxResult Show(Window owner, string message, string caption, MessageBoxButton buttons, MessageBoxImage image )
		{
			var mbox = new MessageBox(owner, message, caption, buttons,  image);
			mbox.ShowDialog();
			return mbox._result;
		}

		public static MessageBoxResult Show(MessageBoxTemplate template, params object[] args)
		{
			// Both Body and Caption are formatted with the same args, so a placeholder index
			// refers to the same argument in each.
			var mbox = new MessageBox(null, string.Format(template.Body, args), string.Format(template.Caption, args), template.Buttons, template.Image);
			mbox.ShowDialog();
			return mbox._result;
		}

		public static MessageBoxResult Show(Window owner, MessageBoxTemplate template, params object[] args)
		{
			var mbox = new MessageBox(owner, string.Format(template.Body, args), string.Format(template.Caption, args), template.Buttons, template.Image);
			mbox.ShowDialog();
			return mbox._result;
		}

		private MessageBox(Window owner, string message, string caption, MessageBoxButton buttons, MessageBoxImage image)
		{
			// These plain properties raise no change notifications, so they are assigned before
			// InitializeComponent builds the content.
			Message = message;
			Caption = caption;
			Buttons = buttons;

			InitializeComponent();

			Owner = owner;

			Closing += DefaultClose;
		}
		void DefaultClose(object s, CancelEventArgs e) {
			_result = GetDefaultResult();
		}

		MessageBoxResult _result;

		public override void OnApplyTemplate()
		{
     
			base.OnApplyTemplate();

			var buttons = (MessageBoxButtons)GetTemplateChild(Buttons_PART);
			buttons.Click += (s, e) =>
			{
				_result = e.Result;

				// Unhooking DefaultClose first keeps the clicked result from being replaced by the
				// default when Close raises Closing.
				Closing -= DefaultClose;
				Close();
			};
		}

		/// <summary>
		/// Maps a dismissal without a button click to OK for OK, Cancel for OKCancel and
		/// YesNoCancel, and No for YesNo; any other value throws.
		/// </summary>
		MessageBoxResult GetDefaultResult()
		{
			switch (Buttons)
			{
				case MessageBoxButton.OK:
					return MessageBoxResult.OK;

				case MessageBoxButton.OKCancel:
					return MessageBoxResult.Cancel;

				case MessageBoxButton.YesNo:
					return MessageBoxResult.No;

				case MessageBoxButton.YesNoCancel:
					return MessageBoxResult.Cancel;
			}

			throw new ArgumentException();
		}

		#region Public Fields

		public string Caption { get; set; }

		public string Message { get; set; }

		public MessageBoxButton Buttons { get; set; }

		#endregion
	}
}
