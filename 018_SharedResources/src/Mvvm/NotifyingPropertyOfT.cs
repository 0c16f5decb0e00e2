/*
 * Holds a named value of type T and checks it with an optional validation function, returning that
 * function's message, or an empty string when none is set.
 */
using System;

namespace SharedResources
{
	public sealed class NotifyingProperty<T> : IValidableNotifyingProperty
	{
		#region Properties

		public string Name { get; set; }

		public Type Type
		{
			get
			{
				return typeof (T);
			}
		}

		public T Value { get; set; }

		#endregion

		#region Validation

		public Func<T, string> ValidationFunction { get; set; }

		public string Validate()
		{
			if (ValidationFunction != null)
			{
				return ValidationFunction(Value);
			}

			return "";
		}

		#endregion
	}
}
