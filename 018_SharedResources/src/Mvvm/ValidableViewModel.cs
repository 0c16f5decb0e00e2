/*
 * Reports per-property validation errors to data binding through IDataErrorInfo. On first lookup
 * it collects, by reflection, the values of instance fields whose declared type implements
 * IValidableNotifyingProperty, and caches that list. The indexer matches a column name against
 * each property's Name and returns its Validate result, with overridable hooks called around the
 * lookup.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

namespace SharedResources.Mvvm
{
    public class ValidableViewModel : ViewModel, IDataErrorInfo
    {
        /// <summary>
        /// The list of the notify properties that should be checked when Validate is called.
        /// </summary>
        private IList<IValidableNotifyingProperty> _notifyProperties;

        protected virtual IEnumerable<IValidableNotifyingProperty> NotifyingProperties
        {
            get
            {
                EnsureNotifyPropertiesListIsCreated();
                return _notifyProperties;
            }
        }

        private void EnsureNotifyPropertiesListIsCreated()
        {
            // The list is built once, so values assigned to those fields after the first lookup
            // are not seen.
            if(_notifyProperties != null) return;

            _notifyProperties =
                GetType()
                    .GetFields(System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Public)
                    .Where(t => t.FieldType.GetInterfaces().Contains(typeof (IValidableNotifyingProperty)))
                    .Select(@field => (IValidableNotifyingProperty) @field.GetValue(this)).ToList();
        }

        protected virtual void BeforeValidation(string columnName) { }
        protected virtual void AfterValidation(string columnName) { }

        public string this[string columnName]
        {
            get
            {
                BeforeValidation(columnName);
                // The first property whose Name equals columnName wins, and names compare
                // case-sensitively.
                var validableProperty = NotifyingProperties.FirstOrDefault(p => p.Name == columnName);
                if(validableProperty != null)
                {
                    AfterValidation(columnName);
                    return validableProperty.Validate();
                }
                
                AfterValidation(columnName);
                // An empty string tells the binding there is no error, which also covers names
                // with no matching property.
                return "";
            }
        }

        public string Error { get; private set; }
    }
}
