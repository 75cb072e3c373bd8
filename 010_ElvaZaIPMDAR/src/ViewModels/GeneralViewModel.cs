/*
 * Backs the General settings page, whose ToggleAll switch both reflects and drives the settings'
 * create-all-files flags.
 */
using System.Linq;
using System.Reflection;
using ElvaZa.IPMDAR.Settings;

namespace ElvaZa.IPMDAR.ViewModels
{
	public class GeneralViewModel : IPMDARViewModelBase
	{
		private bool _toggleAll;

		public bool ToggleAll
		{
			get { return _toggleAll; }
			set { SetProperty(ref _toggleAll, value); }
		}


		public GeneralViewModel(I_IPMDAR_Settings settings) : base(settings)
		{
			Title = "General";
			Settings = settings;
			InitializeToggleAllValue();
			// Subscribed after the initial ToggleAll is set, so that startup assignment does not
			// call ToggleCreateAllFiles.
			PropertyChanged += GeneralViewModel_PropertyChanged;
		}

		private void InitializeToggleAllValue()
		{
			// Reflects over every bool property of the settings' runtime type. ToggleAll starts
			// true only if all of them are true, and also when there are none.
			if (Settings.GetType().GetProperties()
				.Where(p => p.PropertyType == typeof(bool))
				.Select(p => (bool)p.GetValue(Settings))
				.ToList().All(p => p == true))

			{
				ToggleAll = true;
			} else
			{
				ToggleAll = false;
			}

		}

		private void GeneralViewModel_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
		{
			if (e.PropertyName == nameof(ToggleAll))
			{
				Settings.ToggleCreateAllFiles(ToggleAll);
			}
		}
	}
}
