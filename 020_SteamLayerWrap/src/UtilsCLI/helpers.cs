/*
 * Gives the partial Helpers class an empty public parameterless constructor.
 */
using UtilsCLI;

namespace UtilsCLI
{
	public partial class Helpers
	{
		public Helpers()
		{
		}
	}
}
