/*
 * Edits the add-in setting that controls whether the PWA tools group is always shown. The
 * constructor copies the stored value into a bindable property, and the view edits only that copy.
 * The save command writes the copy back, persists the settings, confirms with a message box and
 * closes the dialog with a null result. Closing the dialog any other way leaves the stored
 * settings unchanged.
 */
using Prism.Commands;
using Prism.Services.Dialogs;
using CyraVik.Common.Forms.ViewModels;
using TalteRo.Settings;
using System;
using System.Windows.Forms;

namespace MibeTra.ViewModels.BRASATECAddinSettings
{
    public class ElvaZaAddinSettingsViewModel : CommonViewModelBase, IDialogAware
    {
        private readonly ElvaZaRibbonSettings _addinSettings;

        public ElvaZaAddinSettingsViewModel(ElvaZaRibbonSettings addinSettings)
        {
            Title = "BRASATEC Tools for MS Project Settings";
            _addinSettings = addinSettings;
            AlwaysShowPWAGroup = _addinSettings.AlwaysShowPWAToolsGroup;
        }

        

        private bool _alwaysShowPWAGroup;

        public bool AlwaysShowPWAGroup
        {
            get => _alwaysShowPWAGroup;
            set => SetProperty(ref _alwaysShowPWAGroup, value);
        }

        private DelegateCommand _saveSettingsCommand;
        public DelegateCommand SaveSettingsCommand =>
            _saveSettingsCommand ?? (_saveSettingsCommand = new DelegateCommand(ExecuteSaveSettingsCommand));

        void ExecuteSaveSettingsCommand()
        {
            // The copy-back must come before Save so that the persisted settings include the
            // edited value.
            _addinSettings.AlwaysShowPWAToolsGroup = AlwaysShowPWAGroup;
            
            _addinSettings.Save();

            MessageBox.Show("Settings saved successfully!", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Information);
            RequestClose?.Invoke(null);
        }



        public event Action<IDialogResult> RequestClose;

        public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {

        }

        public void OnDialogOpened(IDialogParameters parameters)
        {

        }
    }
}
