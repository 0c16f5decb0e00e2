/*
 * Checks that ViewModelCollection wraps each model in a view model from the given factory. It also
 * checks that a change to an observable source rebuilds every view model and raises Reset
 * notifications. Finally it builds one collection from a plain array.
 */
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Linq;
using SharedResources.Mvvm;
using Xunit;

namespace Tests.SharedResources018
{
    public class SharedResources018CollectionTests
    {
        /// <summary>
        /// A minimal view model that only keeps its model, so the assertions can compare models.
        /// </summary>
        private class ItemViewModel : IViewModel<string>
        {
            public ItemViewModel(string model) { Model = model; }
            public string Model { get; }
        }

        [Fact]
        public void ViewModelsAreRebuiltWhenTheModelsChange()
        {
            var models = new ObservableCollection<string> { "a", "b" };
            var generated = 0;
            // The counter counts factory calls: two for the first build, then three when adding
            // "c" rebuilds every row, giving the 5 asserted below.
            var viewModels = new ViewModelCollection<ItemViewModel, string>(models, m => { generated++; return new ItemViewModel(m); });
            var actions = new System.Collections.Generic.List<NotifyCollectionChangedAction>();
            viewModels.CollectionChanged += (s, e) => actions.Add(e.Action);

            Assert.Equal(new[] { "a", "b" }, viewModels.Select(v => v.Model));
            var first = viewModels[0];

            models.Add("c");
            Assert.Equal(new[] { "a", "b", "c" }, viewModels.Select(v => v.Model));
            // The first row is a new instance after the change, so earlier view models are not
            // kept.
            Assert.NotSame(first, viewModels[0]);
            Assert.Equal(5, generated);
            // The single Add produced two Reset notifications and no Add notification.
            Assert.Equal("Reset,Reset", string.Join(",", actions));

            models.Clear();
            Assert.Empty(viewModels);

            var fromSequence = new ViewModelCollection<ItemViewModel, string>(new[] { "x" }, m => new ItemViewModel(m));
            Assert.Equal("x", fromSequence.Single().Model);
        }
    }
}
