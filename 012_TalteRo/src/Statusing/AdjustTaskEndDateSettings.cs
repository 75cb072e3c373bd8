/*
 * Holds two settings for adjusting task end dates: a free-form date entry flag kept in the
 * registry under a tool-specific key, and a date field kept as the "AdjustEndDateField" custom
 * property of the active Microsoft Project file. The constructor writes defaults to both stores
 * (false, and the task Finish field). It then reads them into the bindable properties, and only
 * after that subscribes to its own PropertyChanged. Later changes to either property are written
 * back to the matching store by that handler.
 */
using MSProjectUtilities;
using Microsoft.Office.Interop.MSProject;
using Prism.Ioc;
using Prism.Mvvm;
using CyraVik.Common;
using CyraVik.Common.Registry;
using System.ComponentModel;
using System.Threading.Tasks;

namespace TalteRo.Statusing
{
    public class AdjustTaskEndDateSettings : BindableBase, IDatePickerFormSettings
    {
        private string _regPath;
        private readonly Application _prjApp;
        private PjField _initialDateField;
        public PjField InitialDateField
        {
            get { return _initialDateField; }
            set { SetProperty(ref _initialDateField, value); }
        }
        private bool _enableFreeFormDateEntry;
        public bool EnableFreeFormDateEntry
        {
            get { return _enableFreeFormDateEntry; }
            set { SetProperty(ref _enableFreeFormDateEntry, value); }
        }
        public AdjustTaskEndDateSettings(IMSPApp mspApp,
                                         IAldeTix ssiApp)
        {
            _regPath = ssiApp.BaseRegistryPath;
            // Path.Combine joins the parts with backslashes, giving BaseRegistryPath\Default
            // Settings\Default Adjust Task End Date Settings.
            _regPath = System.IO.Path.Combine(_regPath,
                                              "Default Settings",
                                              "Default Adjust Task End Date Settings");
            _prjApp = mspApp.Application;

            // Defaults are set up before reading, and the handler is attached last, so the
            // assignments made while loading raise PropertyChanged with nobody listening and are
            // not written back.
            SetupRegistryLevelSettings();
            SetupProjectLevelSettings();

            GetRegistryLevelSettings();
            GetProjectLevelSettings();

            PropertyChanged += AdjustTaskEndDateSettings_PropertyChanged;
        }


        private void GetRegistryLevelSettings()
        {
            // The default passed here is false, the same default the setup step registers.
            EnableFreeFormDateEntry = RegistryHelper.GetRegistryKeyValue(_regPath,
                                                                         "EnableFreeFormDateEntry",
                                                                         false);
        }
        private void SetupRegistryLevelSettings()
        {
            RegistryHelper.CreateRegistryKey(_regPath,
                                             "EnableFreeFormDateEntry",
                                             false);
        }

        private void AdjustTaskEndDateSettings_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(InitialDateField))
            {
                // With no project open, a new InitialDateField value stays in memory only and is
                // not saved anywhere.
                if (!(_prjApp.ActiveProject is null))
                    _prjApp.ActiveProject.SetCustomProperty("AdjustEndDateField", InitialDateField);
            }
            if(e.PropertyName == nameof(EnableFreeFormDateEntry))
            {
                // nameof yields "EnableFreeFormDateEntry", the same value name that the setup and
                // read steps use as a literal.
                RegistryHelper.SaveRegistryKeyValue(_regPath,
                                                    nameof(EnableFreeFormDateEntry),
                                                    EnableFreeFormDateEntry);
            }
        }

        private void SetupProjectLevelSettings()
        {
            if (!(_prjApp.ActiveProject is null))
            {
                // Only the active project at construction time gets the default property; projects
                // opened later are not touched here.
                _prjApp.ActiveProject.AddCustomProperty("AdjustEndDateField", PjField.pjTaskFinish);
            }
        }
        private void GetProjectLevelSettings()
        {
            if(!(_prjApp.ActiveProject is null))
            {
                // When no project is open this block is skipped and InitialDateField keeps its
                // enum default.
                PjField bln = _prjApp.ActiveProject.GetCustomProperty("AdjustEndDateField", PjField.pjTaskFinish);
                InitialDateField = bln;
            }
        }

        public void Dispose()
        {
        }
    }
}
