using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

namespace SharedResources.MVVM
{
	public class ValidableViewModel : ViewModel, IDataErrorInfo
	{
		#region Constructors

		public ValidableViewModel() {
       }

		#endregion

		#region Private Fields

		private IList<IValidableNotifyingProperty> _notifyProperties;

		#endregion

		#region Properties

		protected virtual IEnumerable<IValidableNotifyingProperty> NotifyingProperties
		{
			get
			{
				EnsureNotifyPropertiesListIsCreated();

				return _notifyProperties;
			}
		}

		/// <summary>
		/// The list is built once, on first access, and cached. Field values are captured at that
		/// moment, so every property field must already be assigned, and later reassignments are
		/// not seen.
		/// </summary>
		private void EnsureNotifyPropertiesListIsCreated()
		{
			if (_notifyProperties != null)
			{
				return;
			}

			// Only public and non-public instance fields whose type implements IValidableNotifyingProperty
			// are collected.
			_notifyProperties = GetType()
				.GetFields(System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Public)
				.Where(t => t.FieldType.GetInterfaces().Contains(typeof(IValidableNotifyingProperty)))
				.Select(field => (IValidableNotifyingProperty) field.GetValue(this))
				.ToList();
		}

		#endregion

		#region Implementation of IDataErrorInfo

		/// <summary>
		/// For <see cref="NotifyingProperty{T}"/>.
		/// Just declare a field in subclass as:
		/// <![CDATA[public NotifyingProperty<type> propertyName = new NotifyingProperty<type>{Name="propertyName"}]]>
		/// and validation value
		/// <![CDATA[ValidationFunction = value => "errorMessage if value is wrong; otherwise empty string";]]>
		/// code for UI binding:
		/// <![CDATA[<TextBox Text="{Binding propertyName, UpdateSourceTrigger=PropertyChanged, ValidatesOnDataErrors=True}" />]]>
		/// </summary>
		/// <param name="columnName"></param>
		/// <returns></returns>
		public string this[string columnName]
		{
			get
			{
				BeforeValidation(columnName);
				// With duplicate names the first matching field wins. An unknown name gets an
				// empty string, meaning no error.
				var property = NotifyingProperties.FirstOrDefault(p => p.Name == columnName);

				if (property != null)
				{
					AfterValidation(columnName);
					return property.Validate();
				}

				AfterValidation(columnName);
				return "";
			}
		}

		/// <summary>
		/// Add any code to execute before the property validation
		/// </summary>
		/// <param name="columnName"></param>
		protected virtual void BeforeValidation(string columnName)
		{ }

		/// <summary>
		/// Add any code to execute after the property validation
		/// </summary>
		/// <param name="columnName"></param>
		protected virtual void AfterValidation(string columnName)
		{ }

		#endregion

		public string Error { get; private set; }
	}
}
