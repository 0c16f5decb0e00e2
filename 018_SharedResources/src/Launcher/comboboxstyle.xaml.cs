using System.Windows;
using System.Windows.Controls;

namespace Launcher
{
	/// <summary>
	/// Interaction logic for LoadOrderComboStyle.xaml
	/// </summary>
	public partial class LoadOrderComboStyle : ResourceDictionary
	{
		public LoadOrderComboStyle()
		{
		}
	}
}
