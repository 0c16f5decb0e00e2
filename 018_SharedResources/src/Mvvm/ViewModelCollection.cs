using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Linq;

using Utils;
using Utils.Collections;

using log4net;

using SharedResources.Mvvm;

namespace SharedResources.Mvvm
{
    /// <summary>
    /// Basically a ThreadSafeObservableCollection of ViewModels with an read only
    /// source collection of models.
    /// When the modle collection gets updated the view models will be generated from it.
    /// <remarks>
    /// For performace it may be better to have a ModelCollection that containts Models and
    /// another ThreadSafeObservableCollection that contains ViewModels. Then on a concrete implementation
    /// of ModelCollection you can have modifying methods like AddOrUpdate(IModel, Date)
    /// whereas you can't have an ViewModelCollection (ObservableCollection&lt;ViewModel&gt;)
    /// since it doesn't hold the dates and thus can't have a implementation of AddOrUpdate(IModel, DateTime),
    /// you could if the VM holds the date, but if the model needs more than a date, then you need to
    /// have the model stored in the VM.
    /// </remarks>
    /// </summary>
    /// <typeparam name="TViewModel"></typeparam>
    /// <typeparam name="TModel"></typeparam>
    public class ViewModelCollection<TViewModel, TModel> : ThreadSafeObservableCollection<TViewModel>
        where TViewModel : class, IViewModel<TModel>
        where TModel : class
    {
        /// <summary>
        /// Source of the models. Any change to it rebuilds every view model in this collection.
        /// </summary>
        private readonly ObservableCollection<TModel> _modelCollection;

        /// <summary>
        /// Makes it no longer possible to register the the CollectionChanged event. It should
        /// rather happen on a source collection through OnSourceCollectionChanged.
        /// </summary>
        public sealed override event NotifyCollectionChangedEventHandler CollectionChanged
        {
            // Subscriptions go straight to the base event. Sealing only stops subclasses from
            // overriding the event again.
            add { base.CollectionChanged += value; }
            remove { base.CollectionChanged -= value; }
        }

        public Func<TModel, TViewModel> ViewModelGenerator { get; protected set; }

        // If we have live updates and clear the collection then when removing a single key,
        // we spam the source collection with thousands of clear events we want to prevent this.
        private bool _enableSynchronization = true;

        /// <summary>
        /// Subscribes to the given collection and fills the view models at once.
        /// </summary>
        public ViewModelCollection([NotNull] ObservableCollection<TModel> modelCollection,
                                   [NotNull] Func<TModel, TViewModel> viewModelGenerator)
        {
            if (modelCollection == null) throw new ArgumentNullException("modelCollection");
            if (viewModelGenerator == null) throw new ArgumentNullException("viewModelGenerator");

            _modelCollection = modelCollection;
            _modelCollection.CollectionChanged += OnSourceCollectionChanged;

            ViewModelGenerator = viewModelGenerator;
            // Must come after ViewModelGenerator is set, since the fill calls the generator for
            // every model.
            FetchItems();
        }

        public ViewModelCollection([NotNull] IEnumerable<TModel> modelCollection,
                                   [NotNull] Func<TModel, TViewModel> viewModelGenerator)
        {
            _enableSynchronization = true;

            if (modelCollection == null) throw new ArgumentNullException("modelCollection");
            if (viewModelGenerator == null) throw new ArgumentNullException("viewModelGenerator");

            // The model collection is created here from the sequence, so only this instance holds
            // it.
            _modelCollection = new UIObservableCollection<TModel>(modelCollection);
            _modelCollection.CollectionChanged += OnSourceCollectionChanged;

            ViewModelGenerator = viewModelGenerator;
            FetchItems();
        }

        /// <summary>
        /// Works on Items directly, so no CollectionChanged is raised for the refill. The flag
        /// makes Update return without effect while the fill runs.
        /// </summary>
        protected void FetchItems()
        {
            // prevent CollectionChanged events whilst initialization
            _enableSynchronization = false;

            Items.Clear();
            foreach (var keyData in Sort(_modelCollection))
                Items.Add(ViewModelGenerator(keyData));

            // re-enable CollectionChanged events
            _enableSynchronization = true;
        }

        /// <summary>
        /// Hook for subclasses to order the initial fill. The default keeps source order. Update
        /// does not call it.
        /// </summary>
        protected virtual IEnumerable<TModel> Sort(IEnumerable<TModel> modelCollection)
        {
            return modelCollection;
        }

        /// <summary>
        /// Every change, whatever its action, leads to a full rebuild.
        /// </summary>
        protected virtual void OnSourceCollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            Update(_modelCollection);
        }

        /// <summary>
        /// Clears the collection and generates a new view model for each model, so old view model
        /// instances are dropped, not reused. An empty sequence leaves the collection empty.
        /// </summary>
        public void Update(IEnumerable<TModel> c)
        {
            // A nested call during a rebuild returns without effect, for example when the
            // generator changes the source.
            if(!_enableSynchronization) return;

            _enableSynchronization = false;

            Clear();

            AddRange(c.Select(t => ViewModelGenerator(t)));
            
            _enableSynchronization = true;
        }

        private static readonly ILog Logger = LogManager.GetLogger(typeof(ViewModelCollection<TViewModel, TModel>));
    }
}
