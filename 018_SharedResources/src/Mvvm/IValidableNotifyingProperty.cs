/*
 * Contract for a named property that reports its own validation message.
 */
namespace SharedResources
{

	public interface IValidableNotifyingProperty
	{

		string Name { get; set; }

		#region Validation

		string Validate();

		#endregion
	}
}
