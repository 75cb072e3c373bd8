using System.Windows.Controls;

namespace ElvaZa.IPMDAR.Views
{
	/// <summary>
	/// Interaction logic for TasksView.xaml
	/// </summary>
	public partial class TasksView : CyraVik.WPF.Extended.SSIUserControl
	{
		/// <summary>
		/// Code-behind does nothing beyond loading the markup; the view's behaviour comes from
		/// bindings on the named controls.
		/// </summary>
		public TasksView()
		{
			InitializeComponent();
		}
	}
}
