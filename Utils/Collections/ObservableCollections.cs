using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;

namespace Utils.Collections
{
    /// <summary>
    /// An observable collection whose changes are made under one lock, and which can add many
    /// items with a single Reset notification.
    /// </summary>
    public class ThreadSafeObservableCollection<T> : ObservableCollection<T>
    {
        private readonly object _sync = new object();

        public ThreadSafeObservableCollection()
        {
        }

        public ThreadSafeObservableCollection(IEnumerable<T> items) : base(items)
        {
        }

        public void AddRange(IEnumerable<T> items)
        {
            lock (_sync)
            {
                CheckReentrancy();
                foreach (var item in items)
                    Items.Add(item);
            }
            OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("Count"));
            OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("Item[]"));
            OnCollectionChanged(new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset));
        }

        protected override void InsertItem(int index, T item)
        {
            lock (_sync) base.InsertItem(index, item);
        }

        protected override void RemoveItem(int index)
        {
            lock (_sync) base.RemoveItem(index);
        }

        protected override void SetItem(int index, T item)
        {
            lock (_sync) base.SetItem(index, item);
        }

        protected override void MoveItem(int oldIndex, int newIndex)
        {
            lock (_sync) base.MoveItem(oldIndex, newIndex);
        }

        protected override void ClearItems()
        {
            lock (_sync) base.ClearItems();
        }
    }

    /// <summary>
    /// An observable collection meant to be bound to the user interface, filled from a sequence.
    /// </summary>
    public class UIObservableCollection<T> : ThreadSafeObservableCollection<T>
    {
        public UIObservableCollection()
        {
        }

        public UIObservableCollection(IEnumerable<T> items) : base(items)
        {
        }
    }
}
