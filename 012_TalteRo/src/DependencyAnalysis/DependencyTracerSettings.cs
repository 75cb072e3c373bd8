/*
 * Keeps the column and dock settings of the dependency tracer, split between the registry and
 * custom properties of the current project. The constructor derives a registry key from the
 * application's base path and creates the dock position value with a Bottom default. It then loads
 * that value and only afterwards subscribes to its own PropertyChanged, so the load does not write
 * the value straight back. Only StartupDockPosition is stored on change. The show flags and
 * additional fields are loaded by SetProject and written only by SaveSettings or
 * SaveProjectLevelSettings. Dispose clears the project and unsubscribes.
 */
using Exception = System.Exception;
using System;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Prism.Commands;
using Prism.Mvvm;
using TalteRo.Settings;
using CyraVik.Common;
using CyraVik.Common.Events;
using CyraVik.Common.Registry;

namespace TalteRo.DependencyAnalysis
{
    public class DependencyTracerSettings : BindableBase, IDependencyTracerSettings, ITaskPaneSettings, IHasEvents, IDisposable
    {

        /// <summary>
        /// Member names become custom property names through ToString. Renaming a member changes
        /// the key it reads, so existing project files would no longer supply its value.
        /// </summary>
        private enum DTProjectSetting
        {
            DTAdditionalField1,
            DTAdditionalField2,
            DTAdditionalField3,
            DTAdditionalField4,
            DTAdditionalField5,
            DTShowRelationshipType,
            DTShowLag,
            DTShowDrivingSlack,
            DTShowUniqueID,
            DTShowID,
            DTShowName
        }

        TaskPaneDockPosition _startupDockPosition;
        PjField _additionalField1;
        PjField _additionalField2;
        PjField _additionalField3;
        PjField _additionalField4;
        PjField _additionalField5;
        bool _showRelationshipType;
        bool _showLag;
        bool _showDrivingSlack;
        bool _showUniqueID;
        bool _showID;
        bool _showName;

        public event EventHandler AfterSettingsSaved;
        public event EventHandler AfterProjectChanged;

        /// <summary>
        /// Guards HookupEvents and UnhookEvents so the handler is subscribed at most once.
        /// </summary>
        public bool EventsHookedUp { get; private set; }
        readonly IAldeTix _elvaZaApp;
        Project _prj;
        /// <summary>
        /// Registry key for this class's values, built once in the constructor.
        /// </summary>
        string _regPath = "";

        public TaskPaneDockPosition StartupDockPosition
        {
            get { return _startupDockPosition; }
            set { SetProperty(ref _startupDockPosition, value); }
        }

        public PjField AdditionalField1
        {
            get { return _additionalField1; }
            set { SetProperty(ref _additionalField1, value); }
        }

        public PjField AdditionalField2
        {
            get { return _additionalField2; }
            set { SetProperty(ref _additionalField2, value); }
        }

        public PjField AdditionalField3
        {
            get { return _additionalField3; }
            set { SetProperty(ref _additionalField3, value); }
        }

        public PjField AdditionalField4
        {
            get { return _additionalField4; }
            set { SetProperty(ref _additionalField4, value); }
        }

        public PjField AdditionalField5
        {
            get { return _additionalField5; }
            set { SetProperty(ref _additionalField5, value); }
        }

        public bool ShowRelationshipType
        {
            get { return _showRelationshipType; }
            set { SetProperty(ref _showRelationshipType, value); }
        }

        public bool ShowLag
        {
            get { return _showLag; }
            set { SetProperty(ref _showLag, value); }
        }

        public bool ShowDrivingSlack
        {
            get { return _showDrivingSlack; }
            set { SetProperty(ref _showDrivingSlack, value); }
        }

        public bool ShowUniqueID
        {
            get { return _showUniqueID; }
            set { SetProperty(ref _showUniqueID, value); }
        }

        public bool ShowID
        {
            get { return _showID; }
            set { SetProperty(ref _showID, value); }
        }

        public bool ShowName
        {
            get { return _showName; }
            set { SetProperty(ref _showName, value); }
        }

        public DependencyTracerSettings(IAldeTix elvaZaApp)
        {
            EventsHookedUp = false;
            _elvaZaApp = elvaZaApp;
            _regPath = _elvaZaApp.BaseRegistryPath + "\\Default Settings\\Default Dependency Tracer Settings";
            SetupRegistryLevelSettings();
            GetRegistryLevelSettings();
            HookupEvents();
        }

        public void HookupEvents()
        {
            if (EventsHookedUp)
                return;

            PropertyChanged += DependencyTracerSettings_PropertyChanged;
            EventsHookedUp = true;
        }

        /// <summary>
        /// Reacts only to StartupDockPosition and writes it at once under its
        /// DependencyTracerSetting name. Every other property change stays in memory until a save.
        /// </summary>
        private void DependencyTracerSettings_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {


            if (e.PropertyName == nameof(StartupDockPosition))
            {
                RegistryHelper.SaveRegistryKeyValue(_regPath, DependencyTracerSetting.StartupDockPosition.ToString(), StartupDockPosition);
            }
        }

        /// <summary>
        /// Passing the same project returns early. Otherwise defaults are seeded, values are loaded
        /// and AfterProjectChanged is raised. Passing null clears the project and still raises the
        /// event, because both helpers return at once on null.
        /// </summary>
        public void SetProject(Project prj)
        {
            if (_prj == prj)
                return;

            _prj = prj;
            SetupProjectLevelSettings();
            GetProjectLevelSettings();
            OnAfterProjectChanged();
        }

        private void OnAfterProjectChanged()
        {
            AfterProjectChanged?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// Seeds each project custom property with a default. Fields 1 and 2 default to the task
        /// Start and Finish fields. Fields 3 to 5 take their defaults from the registry values of
        /// the same setting, with 0 when a value is missing; 0 is later returned without being
        /// checked against the application.
        /// </summary>
        private void SetupProjectLevelSettings()
        {
            if (_prj == null)
                return;

            _prj.AddCustomProperty(DTProjectSetting.DTShowUniqueID.ToString(), true);
            _prj.AddCustomProperty(DTProjectSetting.DTShowID.ToString(), false);
            _prj.AddCustomProperty(DTProjectSetting.DTShowName.ToString(), true);
            _prj.AddCustomProperty(DTProjectSetting.DTShowRelationshipType.ToString(), true);
            _prj.AddCustomProperty(DTProjectSetting.DTShowLag.ToString(), true);
            _prj.AddCustomProperty(DTProjectSetting.DTShowDrivingSlack.ToString(), true);
            _prj.AddCustomProperty(DTProjectSetting.DTAdditionalField1.ToString(), PjField.pjTaskStart);
            _prj.AddCustomProperty(DTProjectSetting.DTAdditionalField2.ToString(), PjField.pjTaskFinish);
            _prj.AddCustomProperty(DTProjectSetting.DTAdditionalField3.ToString(), RegistryHelper.GetRegistryKeyValue(_regPath, DependencyTracerSetting.AdditionalField3.ToString(), (int)0));
            _prj.AddCustomProperty(DTProjectSetting.DTAdditionalField4.ToString(), RegistryHelper.GetRegistryKeyValue(_regPath, DependencyTracerSetting.AdditionalField4.ToString(), (int)0));
            _prj.AddCustomProperty(DTProjectSetting.DTAdditionalField5.ToString(), RegistryHelper.GetRegistryKeyValue(_regPath, DependencyTracerSetting.AdditionalField5.ToString(), (int)0));
        }

        /// <summary>
        /// Creates the registry key and the dock position value, with Bottom as its default.
        /// </summary>
        private void SetupRegistryLevelSettings()
        {
            RegistryHelper.CreateRegistryPath(_regPath);
            RegistryHelper.CreateRegistryKey(_regPath, DependencyTracerSetting.StartupDockPosition.ToString(), TaskPaneDockPosition.Bottom);
        }

        private void GetProjectLevelSettings()
        {
            if (_prj == null)
                return;

            // A project with subprojects always shows Unique IDs and hides IDs, whatever its
            // stored flags say. The next SaveProjectLevelSettings writes these forced values back.
            if (_prj.Subprojects.Count > 0)
            {
                ShowUniqueID = true;
                ShowID = false;
            }
            else
            {
                ShowUniqueID = _prj.GetCustomProperty(DTProjectSetting.DTShowUniqueID.ToString(), true);
                ShowID = _prj.GetCustomProperty(DTProjectSetting.DTShowID.ToString(), false);
            }

            // Setting these properties raises PropertyChanged, but the handler ignores them, so
            // loading writes nothing back.
            ShowName = _prj.GetCustomProperty(DTProjectSetting.DTShowName.ToString(), true);
            ShowRelationshipType = _prj.GetCustomProperty(DTProjectSetting.DTShowRelationshipType.ToString(), true);
            ShowLag = _prj.GetCustomProperty(DTProjectSetting.DTShowLag.ToString(), true);
            ShowDrivingSlack = _prj.GetCustomProperty(DTProjectSetting.DTShowDrivingSlack.ToString(), true);

            PjField f;
            f = GetAdditionalFieldSettingValue(DTProjectSetting.DTAdditionalField1, PjField.pjTaskStart);
            AdditionalField1 = f;

            f = GetAdditionalFieldSettingValue(DTProjectSetting.DTAdditionalField2, PjField.pjTaskFinish);
            AdditionalField2 = f;

            // The literal 0 converts to PjField and marks an empty slot.
            f = GetAdditionalFieldSettingValue(DTProjectSetting.DTAdditionalField3, 0);
            AdditionalField3 = f;

            f = GetAdditionalFieldSettingValue(DTProjectSetting.DTAdditionalField4, 0);
            AdditionalField4 = f;

            f = GetAdditionalFieldSettingValue(DTProjectSetting.DTAdditionalField5, 0);
            AdditionalField5 = f;
        }

        /// <summary>
        /// The stored value is read as an int and cast to the enum, with Bottom passed as the
        /// fallback.
        /// </summary>
        private void GetRegistryLevelSettings()
        {
            StartupDockPosition = (TaskPaneDockPosition)RegistryHelper.GetRegistryKeyValue(_regPath, DependencyTracerSetting.StartupDockPosition.ToString(), (int)TaskPaneDockPosition.Bottom);
        }

        /// <summary>
        /// Turns a stored custom property into a field constant and repairs the stored value when
        /// needed. Numeric text is checked by asking the application for the field's name, which
        /// throws for an unknown constant; in that case the property is replaced with the default.
        /// Non-numeric text is treated as a task field name, resolved to its constant and stored
        /// back as an integer, so later reads take the numeric branch. Needs a non-null project,
        /// and the only caller checks this first.
        /// </summary>
        private PjField GetAdditionalFieldSettingValue(DTProjectSetting settingName, PjField defaultFieldValue)
        {
            Microsoft.Office.Interop.MSProject.Application app = _prj.GetApplication();
            string s = _prj.GetCustomProperty(settingName.ToString(), ((int)defaultFieldValue).ToString());
            int i;
            PjField f;

            if (int.TryParse(s, out i))
            {
                // Zero returns without asking the application, so an empty slot is never reset.
                // For example, a stored "0" for field 1 yields 0 even though its default is
                // pjTaskStart.
                if (i == 0)
                {
                    return (PjField)i;
                }

                try
                {
                    f = (PjField)i;
                    // Called only for its exception; the returned name is discarded.
                    app.FieldConstantToFieldName(f);
                    return f;
                }
                catch (Exception)
                {
                    // Deleting before adding replaces the stored value, and the default is stored
                    // as its integer constant.
                    _prj.DeleteCustomProperty(settingName.ToString());
                    _prj.AddCustomProperty(settingName.ToString(), (int)defaultFieldValue);
                    return defaultFieldValue;
                }
            }
            else
            {
                try
                {
                    i = (int)app.FieldNameToFieldConstant2(s, PjFieldType.pjTask);
                    _prj.DeleteCustomProperty(settingName.ToString());
                    _prj.AddCustomProperty(settingName.ToString(), i);
                    return (PjField)i;
                }
                catch (Exception)
                {
                    _prj.DeleteCustomProperty(settingName.ToString());
                    _prj.AddCustomProperty(settingName.ToString(), (int)defaultFieldValue);
                    return defaultFieldValue;
                }
            }
        }

        /// <summary>
        /// Writes the registry value first, then the project properties, then raises
        /// AfterSettingsSaved. Without a project only the registry part is written.
        /// </summary>
        public void SaveSettings()
        {
            SaveRegistryLevelSettings();
            SaveProjectLevelSettings();
            OnAfterSettingsSaved();
        }

        private void OnAfterSettingsSaved()
        {
            AfterSettingsSaved?.Invoke(this, EventArgs.Empty);
        }

        private void SaveRegistryLevelSettings()
        {
            RegistryHelper.SaveRegistryKeyValue(_regPath, DependencyTracerSetting.StartupDockPosition.ToString(), StartupDockPosition);
        }

        /// <summary>
        /// Public, so callers can store the project values on their own. Returns without writing
        /// anything when no project is set.
        /// </summary>
        public void SaveProjectLevelSettings()
        {
            if (_prj == null)
                return;

            _prj.SetCustomProperty(DTProjectSetting.DTShowUniqueID.ToString(), ShowUniqueID);
            _prj.SetCustomProperty(DTProjectSetting.DTShowID.ToString(), ShowID);
            _prj.SetCustomProperty(DTProjectSetting.DTShowName.ToString(), ShowName);
            _prj.SetCustomProperty(DTProjectSetting.DTShowRelationshipType.ToString(), ShowRelationshipType);
            _prj.SetCustomProperty(DTProjectSetting.DTShowLag.ToString(), ShowLag);
            _prj.SetCustomProperty(DTProjectSetting.DTShowDrivingSlack.ToString(), ShowDrivingSlack);
            _prj.SetCustomProperty(DTProjectSetting.DTAdditionalField1.ToString(), AdditionalField1);
            _prj.SetCustomProperty(DTProjectSetting.DTAdditionalField2.ToString(), AdditionalField2);
            _prj.SetCustomProperty(DTProjectSetting.DTAdditionalField3.ToString(), AdditionalField3);
            _prj.SetCustomProperty(DTProjectSetting.DTAdditionalField4.ToString(), AdditionalField4);
            _prj.SetCustomProperty(DTProjectSetting.DTAdditionalField5.ToString(), AdditionalField5);
        }

        /// <summary>
        /// After this, dock position changes are no longer written to the registry until
        /// HookupEvents runs again.
        /// </summary>
        public void UnhookEvents()
        {
            if (!EventsHookedUp)
                return;

            PropertyChanged -= DependencyTracerSettings_PropertyChanged;
            EventsHookedUp = false;
        }

        /// <summary>
        /// Clears the project before unhooking. A later SetProject with the same project object
        /// then reloads, because the comparison is now against null.
        /// </summary>
        public void Dispose()
        {
            _prj = null;
            UnhookEvents();
        }
    }
}
