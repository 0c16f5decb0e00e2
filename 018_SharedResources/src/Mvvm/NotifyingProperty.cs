/*
 * Untyped name, Type and object value holder, set by the constructor and changeable afterwards.
 */
using System;

namespace SharedResources
{
	public class NotifyingProperty
	{
		public NotifyingProperty(string name, Type type, object value)
		{
			Name = name;
			Type = type;
			Value = value;
		}

		public string Name { get; set; }

		public Type Type { get; set; }

		public object Value { get; set; }
	}
}
