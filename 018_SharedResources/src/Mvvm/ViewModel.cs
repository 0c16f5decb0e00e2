/*
 * Base class for view models that raises PropertyChanged when a setter actually changes a value. A
 * value lives either in a NotifyingProperty holder, whose Name is used in the notification, or in
 * an ordinary backing field named through CallerMemberName. Each SetValue overload compares the
 * old and new values, then assigns and notifies only on a difference or when forceUpdate is true,
 * and returns whether it did so.
 */
using System;
using System.ComponentModel;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;
using System.Windows;

using Utils;

namespace SharedResources.Mvvm
{
    [Serializable]
    public class ViewModel : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Notifies Property
        /// </summary>
        /// <param name="propertyName">Name of the changed property.</param>
        protected virtual void NotifyPropertyChanged(string propertyName)
        {
            // Copying the delegate to a local keeps a handler removed between the null check and
            // the call from causing a null invocation.
            var handler = PropertyChanged;
            if(handler != null)
                handler(this, new PropertyChangedEventArgs(propertyName));
        }

        protected object GetValue(NotifyingProperty notifyingProperty)
        {
            return notifyingProperty.Value;
        }

        protected T GetValue<T>(NotifyingProperty<T> notifyingProperty)
        {
            return notifyingProperty.Value;
        }

        protected virtual bool SetValue(NotifyingProperty notifyingProperty, Object value, bool forceUpdate = false)
        {
            // On object, != is reference equality, so a newly boxed value or a distinct but equal
            // string counts as a change. The generic overloads use Equals instead.
            if(notifyingProperty.Value != value || forceUpdate)
            {
                notifyingProperty.Value = value;
                NotifyPropertyChanged(notifyingProperty.Name);

                return true;
            }
            return false;
        }

        [NotifyPropertyChangedInvocator]
        protected virtual bool SetValue<T>(NotifyingProperty<T> notifyingProperty, T value, bool forceUpdate = false)
        {
            if(!Equals(notifyingProperty.Value, value) || forceUpdate)
            {
                notifyingProperty.Value = value;
                NotifyPropertyChanged(notifyingProperty.Name);

                return true;
            }
            return false;
        }

        /// <summary>
        /// propertyName is filled from the calling member's name, so calling this from a property
        /// setter notifies that property without passing its name.
        /// </summary>
        [NotifyPropertyChangedInvocator]
        protected virtual bool SetValue<T>(ref T field, [CanBeNull]T value, [CallerMemberName] string propertyName = null)
        {
            if(!Equals(field, value))
            {
                field = value;
                NotifyPropertyChanged(propertyName);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Both properties read Application.Current each time they are accessed.
        /// MainWindowResources also needs a main window to exist at that moment.
        /// </summary>
        public ResourceDictionary ApplicationResources { get { return Application.Current.Resources; } }
        public ResourceDictionary MainWindowResources { get { return Application.Current.MainWindow.Resources; } }
    }
}
