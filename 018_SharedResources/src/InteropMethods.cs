/*
 * Returns no window placement object: its single factory method yields null.
 */
using System.Windows;

namespace SharedResources
{
	internal static class InteropMethods
	{
		public static NativeMethods.WINDOWPLACEMENT InitializeWindowPlacement()
		{
			return null;
		}
	}
}
