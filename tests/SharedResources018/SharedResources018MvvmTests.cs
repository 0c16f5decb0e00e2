/*
 * Checks the notifying-property base classes. Model keeps Path and Count in NotifyingProperty
 * objects made by N.Create and reads and writes them through GetValue and SetValue. A plain field
 * is written through SetValue(ref ...). The tests record PropertyChanged names and query
 * validation through IDataErrorInfo, and Facade repeats the notification check on
 * ObservableObject.
 */
using System.Collections.Generic;
using System.ComponentModel;
using SharedResources;
using SharedResources.Mvvm;
using Xunit;

namespace Tests.SharedResources018
{
    public class SharedResources018MvvmTests
    {
        private class Model : ValidableViewModel
        {
            private readonly NotifyingProperty<string> PathProperty = N.Create<string>("Path");
            /// <summary>
            /// Count starts at 3, the second argument to N.Create; Path is created without a
            /// default.
            /// </summary>
            private readonly NotifyingProperty<int> CountProperty = N.Create("Count", 3);
            private string _plain;

            public Model()
            {
                // The validator returns an empty string for a valid value and a message otherwise,
                // and the IDataErrorInfo indexer below returns that text.
                PathProperty.ValidationFunction = s => string.IsNullOrEmpty(s) ? "Path is required" : "";
            }

            public string Path { get => GetValue(PathProperty); set => SetValue(PathProperty, value); }
            public int Count { get => GetValue(CountProperty); set => SetValue(CountProperty, value); }
            /// <summary>
            /// The third argument true forces the notification even when the value is unchanged.
            /// </summary>
            public int ForcedCount { set => SetValue(CountProperty, value, true); }
            public string Plain { get => _plain; set => SetValue(ref _plain, value); }
        }

        /// <summary>
        /// Subscribes before the changes are made and returns the live list that the handler
        /// appends to.
        /// </summary>
        private static List<string> Record(INotifyPropertyChanged source)
        {
            var names = new List<string>();
            source.PropertyChanged += (s, e) => names.Add(e.PropertyName);
            return names;
        }

        [Fact]
        public void SetValueNotifiesUnderThePropertyNameOnlyOnChange()
        {
            var model = new Model();
            var names = Record(model);
            Assert.Equal(3, model.Count);

            model.Count = 3;
            model.Count = 4;
            model.ForcedCount = 4;
            model.Plain = "a";
            model.Plain = "a";

            // Setting 3 over 3 and "a" over "a" raise nothing; 4 raises Count, the forced 4 raises
            // Count again, and the first "a" raises Plain.
            Assert.Equal(new[] { "Count", "Count", "Plain" }, names);
            Assert.Equal(4, model.Count);
        }

        [Fact]
        public void ValidationAnswersByPropertyName()
        {
            var model = new Model();
            var errors = (IDataErrorInfo)model;

            // Path starts unset, so the validator reports it before any assignment.
            Assert.Equal("Path is required", errors["Path"]);
            model.Path = "C:\\x";
            Assert.Equal("", errors["Path"]);
            // A property without a validation function and an unknown name are both valid.
            Assert.Equal("", errors["Count"]);
            Assert.Equal("", errors["Unknown"]);
        }

        private class Facade : ObservableObject
        {
            private readonly NotifyingProperty<bool> OnlineProperty = N.Create<bool>("IsOnline", false);
            /// <summary>
            /// Because of the forced flag, assigning false over the default false still raises,
            /// giving the two events asserted below.
            /// </summary>
            public bool IsOnline { get => GetValue(OnlineProperty); set => SetValue(OnlineProperty, value, true); }
        }

        [Fact]
        public void ObservableObjectNotifiesWithoutWpf()
        {
            var facade = new Facade();
            var names = Record(facade);
            facade.IsOnline = false;
            facade.IsOnline = true;
            Assert.Equal(new[] { "IsOnline", "IsOnline" }, names);
            Assert.True(facade.IsOnline);
        }
    }
}
