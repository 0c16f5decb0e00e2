using System.ComponentModel;
using System.Windows;

namespace SharedResources.MVVM
{
	public class ViewModel : INotifyPropertyChanged
	{
		#region Implementation of INotifyPropertyChanged

		public event PropertyChangedEventHandler PropertyChanged;

		protected virtual void NotifyPropertyChanged(string propertyName)
		{
			// Copying the handler first keeps an unsubscribe between the null check and the call
			// from leaving a null delegate.
			var h = PropertyChanged;
			if (h != null)
			{
				h(this, new PropertyChangedEventArgs(propertyName));
			}
		}

			/// <summary>
		/// for launcher, getting NotifyingProperty values 
		/// </summary>
		/// <param name="notifyingProperty"></param>
		/// <returns></returns>
		protected object GetValue(NotifyingProperty notifyingProperty)
		{
			return notifyingProperty.Value;
		}

		/// <summary>
		/// for launcher, getting NotifyingProperty values 
		/// </summary>
		/// <param name="notifyingProperty"></param>
		/// <returns></returns>
		protected  T GetValue<T>(NotifyingProperty<T> notifyingProperty)
		{
			return notifyingProperty.Value;
		}

		/// <summary>
		/// for Launcher, setting  NotifyingProperty values
		/// </summary>
		/// <param name="notifyingProperty"></param>
		/// <param name="value"></param>
		/// <param name="forceUpdate"></param>
		protected virtual void SetValue(NotifyingProperty notifyingProperty, object  value, bool forceUpdate = false)
		{
			// This is a reference comparison on object: two separately boxed 5s differ, so setting
			// an equal boxed value still raises the notification.
			if (notifyingProperty.Value != value || forceUpdate)
			{
				notifyingProperty.Value = value;
				// The property's Name is sent as the changed property, so it must match the
				// binding path.
				NotifyPropertyChanged(notifyingProperty.Name);
			}
		}

		/// <summary>
		/// for Launcher, setting  NotifyingProperty values
		/// </summary>
		/// <param name="notifyingProperty"></param>
		/// <param name="value"></param>
		/// <param name="forceUpdate"></param>
		protected virtual void SetValue<T>(NotifyingProperty<T> notifyingProperty, T value, bool forceUpdate = false)
		{
			// Equals compares by value here, so an equal value raises nothing unless forceUpdate
			// is set.
			if (!Equals(notifyingProperty.Value, value) || forceUpdate)
			{
				notifyingProperty.Value = value;
				NotifyPropertyChanged(notifyingProperty.Name);
			}
		}

		#endregion

		public ResourceDictionary ApplicationResources
		{
			get
			{
				// Requires a running Application; MainWindowResources also requires MainWindow to
				// be set.
				return Application.Current.Resources;
			}
		}

		public ResourceDictionary MainWindowResources
		{
			get
			{
				return Application.Current.MainWindow.Resources;

			}
		}
	}
}
