/*
 * Manages named settings templates kept as JSON files in the settings object's directory. Setting
 * SettingsObject fills SettingsFiles with the template names through the class's own
 * PropertyChanged handler. From there the user can save the current settings under a name, apply
 * or import a template, reset to defaults or open the folder. Applying a template replaces
 * SettingsObject and publishes SettingsTemplateChangedEvent, so other parts of the program receive
 * the new instance. Every command is disabled while IsBusy is true.
 */
using Prism.Commands;
using Prism.Events;
using Prism.Ioc;
using Prism.Regions;
using Prism.Services.Dialogs;
using CyraVik.Common.Forms.Events;
using CyraVik.Common.Forms.Views;
using CyraVik.Common.Settings;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using Newtonsoft.Json;
using CyraVik.Common.FileServices;
using Microsoft.WindowsAPICodePack.Dialogs;
using CommonFileDialogResult = Microsoft.WindowsAPICodePack.Dialogs.CommonFileDialogResult;

namespace CyraVik.Common.Forms.ViewModels
{
	using Forms = System.Windows.Forms;

	public class SettingsTemplateSelectorViewModel : CommonViewModelBase, INavigationAware
	{
		private readonly IEventAggregator _eventAggregator;
		private ISavableSettings _settingsObject;
		/// <summary>
		/// Template names without the ".json" extension. The list is rebuilt as a new collection
		/// each time, not edited in place.
		/// </summary>
		private ObservableCollection<string> settingFiles = new ObservableCollection<string>();

		private string selectedSettingsFile;

		public ISavableSettings SettingsObject
		{
			get => _settingsObject;
			set
			{
				SetProperty(ref _settingsObject, value);
			}
		}

		public ObservableCollection<string> SettingsFiles
		{
			get => settingFiles; set
			{
				SetProperty(ref settingFiles, value);
			}
		}

		public string SelectedSettingsFile
		{
			get => selectedSettingsFile; set
			{
				SetProperty(ref selectedSettingsFile, value);
			}
		}

		public SettingsTemplateSelectorViewModel(IEventAggregator eventAggregator)
		{
			_eventAggregator = eventAggregator;
			// Each command re-queries CanExecute when IsBusy changes; touching the lazy properties
			// here also creates the commands.
			SaveSettingsTemplateCommand.ObservesProperty(() => IsBusy);
			ApplySettingsTemplateCommand.ObservesProperty(() => IsBusy);
			ImportSettingsTemplateCommand.ObservesProperty(() => IsBusy);
			ResetDefaultSettingsCommand.ObservesProperty(() => IsBusy);
			OpenSettingsFolderCommand.ObservesProperty(() => IsBusy);
			// Listening to its own changes means every assignment to SettingsObject, including the
			// one in apply, reloads the file list.
			PropertyChanged += SettingsTemplateSelectorViewModel_PropertyChanged;
		}

		private void SettingsTemplateSelectorViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			if (e.PropertyName == nameof(SettingsObject))
			{
				SetSettingFiles();
			}
		}

		private DelegateCommand _saveSettingsTemplateCommand;

		public DelegateCommand SaveSettingsTemplateCommand =>
			_saveSettingsTemplateCommand ?? (_saveSettingsTemplateCommand = new DelegateCommand(ExecuteSaveSettingsTemplate, CanExecuteSaveSettingsTemplate));

		/// <summary>
		/// Opens the InputBox dialog prefilled with the current name. Characters not valid in file
		/// names are rejected, so the input can be used as a file name. The save itself happens in
		/// OnInputBoxClosed.
		/// </summary>
		void ExecuteSaveSettingsTemplate()
		{
			if (SettingsObject == null)
			{
				return;
			}

			DialogParameters parameters = new DialogParameters();
			parameters.Add("Title", "Save Settings Template");
			parameters.Add("Prompt",
				"Please enter a name for your settings. To overwrite existing settings, use the same name.");
			parameters.Add("UserInput", SettingsObject.Name);
			parameters.Add("IllegalCharacters", Path.GetInvalidFileNameChars());

			ViewHelper.ShowDialogWindowCenter(IntPtr.Zero, "InputBox", parameters, OnInputBoxClosed, true);
		}

		/// <summary>
		/// Acts only on OK with non-blank text. The settings are renamed, then saved under that
		/// name, so an existing name overwrites its file. The list is refreshed to show a new
		/// entry.
		/// </summary>
		private void OnInputBoxClosed(IDialogResult obj)
		{
			if (obj.Result != ButtonResult.OK)
			{
				return;
			}

			var text = obj.Parameters.GetValue<string>("UserInput");
			if (!String.IsNullOrWhiteSpace(text))
			{
				SettingsObject.Name = text;
				SettingsObject.SaveAs(text);

				SetSettingFiles();

				Forms.MessageBox.Show(
					$"Setting template \"{text}\" have been saved.",
					"CyraVik", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Information);
			}
		}

		private bool CanExecuteSaveSettingsTemplate()
		{
			return !IsBusy;
		}

		private DelegateCommand _applySettingsTemplateCommand;

		public DelegateCommand ApplySettingsTemplateCommand =>
			_applySettingsTemplateCommand ?? (_applySettingsTemplateCommand = new DelegateCommand(ExecuteApplySettingsTemplateCommand, CanExecuteApplySettingsTemplateCommand));

		void ExecuteApplySettingsTemplateCommand()
		{
			if (String.IsNullOrWhiteSpace(SelectedSettingsFile))
			{
				Forms.MessageBox.Show("You must select a settings configuration from the list to use this feature. Please try again",
					"CyraVik", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Warning);
				return;
			}

			// A selection of "Office" resolves to Office.json inside DirectoryLocation.
			var settingsFilePath = Path.Combine(SettingsObject.DirectoryLocation, SelectedSettingsFile + ".json");

			if (!File.Exists(settingsFilePath))
			{
				Forms.MessageBox.Show(
					"The settings file selected no longer exists. Please select a different settings configuration and try again.",
					"CyraVik", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error);
				// The file may have been removed outside the program, so the list is reloaded to
				// drop stale names.
				SetSettingFiles();
				return;
			}

			var fileText = String.Empty;
			fileText = File.ReadAllText(settingsFilePath);

			ISavableSettings settings = null;
			try
			{
				// Deserializing into the runtime type of the current settings fills the concrete
				// class, not just the interface.
				settings = (ISavableSettings)JsonConvert.DeserializeObject(fileText, SettingsObject.GetType());
			}
			catch (Exception ex)
			{
				Forms.MessageBox.Show(
					$"\"{SelectedSettingsFile}\" settings were NOT able to be applied. There is an error with the file selected.",
					"CyraVik", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error);
				return;
			}

			// JSON text of "null" deserializes to null without throwing. It is ignored, so
			// SettingsObject is never cleared this way.
			if (settings == null)
			{
				return;
			}

			// This assignment reloads the list through the PropertyChanged handler before the
			// event carries the new object to subscribers.
			SettingsObject = settings;

			_eventAggregator.GetEvent<SettingsTemplateChangedEvent>().Publish(SettingsObject);

			Forms.MessageBox.Show($"\"{SelectedSettingsFile}\" settings have been applied.", "CyraVik",
				Forms.MessageBoxButtons.OK,
				Forms.MessageBoxIcon.Information);
		}

		private bool CanExecuteApplySettingsTemplateCommand()
		{
			return !IsBusy;
		}

		private DelegateCommand _importSettingsTemplateCommand;

		public DelegateCommand ImportSettingsTemplateCommand =>
			_importSettingsTemplateCommand ?? (_importSettingsTemplateCommand = new DelegateCommand(ExecuteImportSettingsCommand, CanExecuteImportSettingsCommand));

		/// <summary>
		/// Parsing the chosen file is only a check, and the result is thrown away. The file is then
		/// copied as-is into the settings directory, overwriting any file of the same name. After
		/// the list reloads, the imported template is selected.
		/// </summary>
		void ExecuteImportSettingsCommand()
		{
			if (SettingsObject == null)
			{
				Forms.MessageBox.Show(
					"An error occurred with this feature",
					"CyraVik", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error);
				return;
			}

			var fileName = FileHelper.BrowseForJSONFile("Please browse for a settings JSON file.");
			if (String.IsNullOrWhiteSpace(fileName))
			{
				return;
			}

			var fileText = File.ReadAllText(fileName);

			try
			{
				object settings = JsonConvert.DeserializeObject(fileText, SettingsObject.GetType());
			}
			catch (Exception ex)
			{
				Forms.MessageBox.Show(
					"The file selected is not a valid settings file. Please try again.",
					"CyraVik", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error);
				return;
			}

			var destinationFilePath = String.Empty;
			try
			{
				var settingsFileName = FileHelper.GetFileNameWithoutFilePath(fileName);
				// The source file name is kept, so importing over an existing template replaces
				// it.
				destinationFilePath = Path.Combine(this.SettingsObject.DirectoryLocation, settingsFileName);
				File.Copy(fileName, destinationFilePath, true);

			}
			catch (Exception ex)
			{
				Forms.MessageBox.Show($"The file selected could not be copied to the settings location. Please try again.",
					"CyraVik", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error);
				return;
			}

			SetSettingFiles();

			var settingsFileNameWithoutExtension = Path.GetFileNameWithoutExtension(destinationFilePath);

			// FirstOrDefault leaves the selection null when no listed name matches the copied
			// file.
			SelectedSettingsFile = SettingsFiles.Where(f => f == settingsFileNameWithoutExtension).FirstOrDefault();

		}

		private bool CanExecuteImportSettingsCommand()
		{
			return !IsBusy;
		}

		private DelegateCommand _resetDefaultSettingsCommand;

		public DelegateCommand ResetDefaultSettingsCommand =>
			_resetDefaultSettingsCommand ?? (_resetDefaultSettingsCommand = new DelegateCommand(ExecuteResetDefaultSettingsCommand, CanExecuteResetDefaultSettingsCommand));

		void ExecuteResetDefaultSettingsCommand()
		{
			if (SettingsObject == null)
			{
				Forms.MessageBox.Show(
					"An error occurred with this feature",
					"CyraVik", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error);
				return;
			}

			// Resets the current object in place. No event is published and the file list is not
			// reloaded.
			SettingsObject.ResetToDefault();

			Forms.MessageBox.Show(
				"Settings have been reset to default options.",
				"CyraVik", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Information);
		}

		private bool CanExecuteResetDefaultSettingsCommand()
		{
			return !IsBusy;
		}

		private DelegateCommand _openSettingsFolderCommand;

		public DelegateCommand OpenSettingsFolderCommand =>
			_openSettingsFolderCommand ?? (_openSettingsFolderCommand = new DelegateCommand(ExecuteOpenSettingsFolderCommand, CanExecuteOpenSettingsFolderCommand));

		void ExecuteOpenSettingsFolderCommand()
		{

			if (SettingsObject == null)
			{
				Forms.MessageBox.Show(
					"An error occurred with this feature",
					"CyraVik", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error);
				return;
			}

			// Opens the settings directory through the shell.
			Process.Start(SettingsObject.DirectoryLocation);
		}

		private bool CanExecuteOpenSettingsFolderCommand()
		{
			return !IsBusy;
		}

		/// <summary>
		/// Does nothing while SettingsObject is null. The directory is created if missing, so a
		/// first run shows an empty list instead of failing. Every file in the directory is listed
		/// with ".json" removed by FileHelper. If listing throws, the previous collection stays
		/// unchanged.
		/// </summary>
		private void SetSettingFiles()

		{
			if (SettingsObject == null)
			{
				return;
			}

			if (!Directory.Exists(SettingsObject.DirectoryLocation))
			{
				Directory.CreateDirectory(SettingsObject.DirectoryLocation);
			}

			List<string> files = new List<string>();

			try
			{
				files = Directory.GetFiles(SettingsObject.DirectoryLocation).ToList();
				files = files.Select(f => FileHelper.GetFileNameWithoutExtension(f, ".json")).ToList();
				SettingsFiles = new ObservableCollection<string>(files);
			}
			catch (Exception ex)
			{
			}



		}

		public bool IsNavigationTarget(NavigationContext navigationContext)
		{
			// Returning true lets Prism reuse this instance on every navigation to the view.
			return true;
		}

		public void OnNavigatedFrom(NavigationContext navigationContext)
		{

		}

		/// <summary>
		/// Navigation passes no data in, so SettingsObject must be assigned from outside.
		/// </summary>
		public void OnNavigatedTo(NavigationContext navigationContext)
		{
			
		}
	}
}
