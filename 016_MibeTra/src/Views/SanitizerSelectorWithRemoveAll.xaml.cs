/*
 * Code-behind for SanitizerSelectorWithRemoveAll, which only loads its XAML content.
 */
using System.Windows;

namespace MibeTra.Views
{
	public partial class SanitizerSelectorWithRemoveAll
	{
		public SanitizerSelectorWithRemoveAll()
		{
			InitializeComponent();
		}
	}
}
