/*
 * Code-behind for the DrivingPathAnalysis view, which only loads its XAML content.
 */
using CyraVik.WPF.Extended;

namespace MibeTra.Views
{
	public partial class DrivingPathAnalysis
	{
		public DrivingPathAnalysis()
		{
			this.InitializeComponent();
		}

	}

}
