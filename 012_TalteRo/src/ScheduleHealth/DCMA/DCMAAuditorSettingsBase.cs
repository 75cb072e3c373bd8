/*
 * Holds the options that DCMA audits share: four task-type definitions, the critical path settings
 * and a high total float threshold in minutes. These are kept as JSON custom properties on the
 * active Microsoft Project project, each keyed by the prefix plus the property name. The app-aware
 * constructor writes defaults, reads the stored values back, applies the task-type labels and
 * field options, and subscribes to change events last. After that, replacing a watched property or
 * changing a member of the critical path settings rewrites its custom property at once.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using Prism.Mvvm;
using Prism.Ioc;
using Microsoft.Office.Interop.MSProject;
using Newtonsoft.Json;
using MSProjectUtilities;
using MSProjectUtilities.Tasks;
using MSProjectUtilities.Fields;
using MSProjectUtilities.ProjectServer;
using TalteRo.ScheduleHealth.General;

namespace TalteRo.ScheduleHealth.DCMA
{
    public abstract partial class DCMAAuditorSettingsBase : ScheduleHealthSettingsBase, IDCMAAuditSettings
    {
        protected bool eventsHookedUp = false;

        /// <summary>
        /// Only replacing the whole definition raises a change that gets persisted; editing members
        /// of the existing instance is not watched here.
        /// </summary>
        public MSPTaskTypeDefinition LOETaskDefinition
        {
            get { return loeTaskDefinition; }
            set { SetProperty(ref loeTaskDefinition, value); }
        }

        public MSPTaskTypeDefinition SVTTaskDefinition
        {
            get { return svtTaskDefinition; }
            set { SetProperty(ref svtTaskDefinition, value); }
        }

        /// <summary>
        /// The property name, spelling included, forms the stored key
        /// SSIDCMAAudit_PlannningPackageTaskDefinition, so renaming it would stop earlier saved
        /// values from loading.
        /// </summary>
        public MSPTaskTypeDefinition PlannningPackageTaskDefinition
        {
            get { return planningPackageTaskDefinition; }
            set { SetProperty(ref planningPackageTaskDefinition, value); }
        }

        public MSPTaskTypeDefinition ScheduleMarginTaskDefinition
        {
            get { return scheduleMarginTaskDefinition; }
            set { SetProperty(ref scheduleMarginTaskDefinition, value); }
        }

        private CriticalPathSettings criticalPathSettings;
        public CriticalPathSettings CriticalPathSettings
        {
            get { return criticalPathSettings; }
            set { SetProperty(ref criticalPathSettings, value); }
        }

        /// <summary>
        /// Loaded with a fallback of 44 days in minutes; this name is not among those the change
        /// handler persists, so later assignments are not written to the project.
        /// </summary>
        private int highTotalFloatMinutesDefinition;
        public int HighTotalFloatMinutesDefinition
        {
            get { return highTotalFloatMinutesDefinition; }
            set { SetProperty(ref highTotalFloatMinutesDefinition, value); }
        }

        protected IProjectServerHelper projectServerHelper;
        /// <summary>
        /// Prefix shared by every custom property this class reads and writes, e.g.
        /// SSIDCMAAudit_CriticalPathSettings.
        /// </summary>
        private string settingsPrefix;
         
        /// <summary>
        /// Resolves the project server helper from the Prism container and sets up labels, field
        /// options and event hooks, but reads and writes no project custom properties.
        /// </summary>
        public DCMAAuditorSettingsBase() : base()
        {
            loeTaskDefinition = new MSPTaskTypeDefinition();
            svtTaskDefinition = new MSPTaskTypeDefinition();
            planningPackageTaskDefinition = new MSPTaskTypeDefinition();
            scheduleMarginTaskDefinition = new MSPTaskTypeDefinition();
            criticalPathSettings = new CriticalPathSettings();
            projectServerHelper = Prism.Ioc.ContainerLocator.Container.Resolve<IProjectServerHelper>();
            settingsPrefix = "SSIDCMAAudit_";
            SetupTaskTypeDefinitions();
            HookupDCMAAuditSettingsBaseEvents();



        }

        public DCMAAuditorSettingsBase(IMSPApp mspApp, IProjectServerHelper projectServerHelper) : base(mspApp)
        {
            loeTaskDefinition = new MSPTaskTypeDefinition();
            svtTaskDefinition = new MSPTaskTypeDefinition();
            planningPackageTaskDefinition = new MSPTaskTypeDefinition();
            scheduleMarginTaskDefinition = new MSPTaskTypeDefinition();
            criticalPathSettings = new CriticalPathSettings();
            this.projectServerHelper = projectServerHelper;
            settingsPrefix = "SSIDCMAAudit_";
            // Defaults are written before they are read back, and labels and field options are
            // applied after loading, so they replace any label a stored definition carried.
            SetupProjectLevelSettings();
            GetProjectLevelSettings();
            SetupTaskTypeDefinitions();

            // Hooked last so the assignments made while loading trigger no writes, and the nested
            // handler attaches to the loaded CriticalPathSettings instance rather than the default
            // one.
            HookupDCMAAuditSettingsBaseEvents();
        }


        protected void HookupDCMAAuditSettingsBaseEvents()
        {
            this.PropertyChanged += DCMAAuditSettingsBase_PropertyChanged;
            this.CriticalPathSettings.PropertyChanged += CriticalPathSettings_PropertyChanged;

        }

        /// <summary>
        /// Must run while the same CriticalPathSettings instance is in place, otherwise the nested
        /// handler stays attached to the instance it was hooked to.
        /// </summary>
        protected void UnhookDCMAAuditSettingsBaseEvents()
        {
            this.PropertyChanged -= DCMAAuditSettingsBase_PropertyChanged;
            this.CriticalPathSettings.PropertyChanged -= CriticalPathSettings_PropertyChanged;
        }

        /// <summary>
        /// Persists only the five watched names: it looks the property up on the runtime type by
        /// the event's name, serializes its value to JSON and stores it under the prefix plus that
        /// name.
        /// </summary>
        private void DCMAAuditSettingsBase_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // prjapp should be set in base - it cannot be null

            if (e.PropertyName == nameof(this.LOETaskDefinition) ||
                e.PropertyName == nameof(this.SVTTaskDefinition) ||
                e.PropertyName == nameof(this.PlannningPackageTaskDefinition) ||
                e.PropertyName == nameof(this.ScheduleMarginTaskDefinition) ||
                e.PropertyName == nameof(this.CriticalPathSettings)
                )
            {
                // The project is read when the event fires, so values go to whichever project is
                // active then; with none active, the change stays in memory only.
                Project p = this.prjApp.Application.ActiveProject;
                if (p != null) // Options.Settings has a hook
                {
                    string customPropValue = JsonConvert.SerializeObject(this.GetType().GetProperty(e.PropertyName).GetValue(this));
                    p.SetCustomProperty(settingsPrefix + e.PropertyName, customPropValue);
                }
            }
        }

        /// <summary>
        /// Any member change, e.g. a new PathFocusTaskUniqueID, rewrites the whole serialized
        /// CriticalPathSettings under its single key.
        /// </summary>
        private void CriticalPathSettings_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // prjapp should be set in base - it cannot be null
            Project p = this.prjApp.Application.ActiveProject;
            if (p != null) // Options.Settings has a hook
            {
                string customPropValue = JsonConvert.SerializeObject(this.CriticalPathSettings);
                p.SetCustomProperty(settingsPrefix + nameof(this.CriticalPathSettings), customPropValue);
            }
        }

        /// <summary>
        /// Labels are set on the current definition instances, overriding any TaskType loaded from
        /// the project.
        /// </summary>
        private void SetupTaskTypeDefinitions()
        {
            this.LOETaskDefinition.TaskType = "Level of Effort (LOE)";
            this.SVTTaskDefinition.TaskType = "Schedule Visibility Task (SVT)";
            this.ScheduleMarginTaskDefinition.TaskType = "Schedule Margin";
            this.PlannningPackageTaskDefinition.TaskType = "Planning Package";

            SetTaskTypeDefinitionFieldOptions();
        }

        /// <summary>
        /// Builds the fields a definition may key on: task name first, then local text, enterprise
        /// text, local outline code, enterprise outline code and local flag fields, in that order.
        /// </summary>
        private void SetTaskTypeDefinitionFieldOptions()
        {
            List<PjField> fieldsList = new List<PjField>();
            fieldsList.Add(PjField.pjTaskName);
            MSPFieldHelper.GetMSPLocalFields(this.prjApp.Application, MSPFieldDataType.Text, PjFieldType.pjTask).ForEach(f => fieldsList.Add(f.FieldConstant));
            projectServerHelper.GetSavedEnterpriseFields().Where(f => f.DataType == MSPFieldDataType.Text).ToList().ForEach(f => fieldsList.Add(f.FieldConstant));
            MSPFieldHelper.GetMSPLocalFields(this.prjApp.Application, MSPFieldDataType.OutlineCode, PjFieldType.pjTask).ForEach(f => fieldsList.Add(f.FieldConstant));
            projectServerHelper.GetSavedEnterpriseFields().Where(f => f.DataType == MSPFieldDataType.OutlineCode).ToList().ForEach(f => fieldsList.Add(f.FieldConstant));
            MSPFieldHelper.GetMSPLocalFields(this.prjApp.Application, MSPFieldDataType.Flag, PjFieldType.pjTask).ForEach(f => fieldsList.Add(f.FieldConstant));
            PjField[] f2use = fieldsList.ToArray();


            // All four definitions receive the same array instance, so changing an element through
            // one changes it for all.
            LOETaskDefinition.FieldOptions = f2use;
            PlannningPackageTaskDefinition.FieldOptions = f2use;
            SVTTaskDefinition.FieldOptions = f2use;
            ScheduleMarginTaskDefinition.FieldOptions = f2use;

        }

        /// <summary>
        /// Blank or whitespace-only stored values leave the current defaults in place; non-blank
        /// ones replace the instance.
        /// </summary>
        private void GetProjectLevelSettings()
        {
            Project p = this.prjApp.Application.ActiveProject;
            if (p != null) // Options.Settings has a hook
            {
                string customPropValue = MSPProjectExtensions.GetCustomProperty<string>(p, settingsPrefix + nameof(this.CriticalPathSettings), String.Empty);
                if (!String.IsNullOrWhiteSpace(customPropValue))
                    this.CriticalPathSettings = JsonConvert.DeserializeObject<CriticalPathSettings>(customPropValue);

                // Reflection over the runtime type also picks up MSPTaskTypeDefinition properties
                // a derived class adds, each keyed by its name.
                foreach (var pi in this.GetType().GetProperties().Where(i => i.PropertyType == typeof(MSPTaskTypeDefinition)))
                {
                    customPropValue = MSPProjectExtensions.GetCustomProperty<string>(p, settingsPrefix + pi.Name, String.Empty);
                    if (!String.IsNullOrWhiteSpace(customPropValue))
                        pi.SetValue(this, JsonConvert.DeserializeObject<MSPTaskTypeDefinition>(customPropValue));
                }

                //calculate high total float minute definition from a number of days
                int loadedTFInMinutes = MSPDurationUtilities.ConvertPrjDurationToMinutes(44, MSPDurationType.Days, p);
                // Falls back to 44 days converted with the project's own duration settings; at 480
                // minutes per day that is 21120.
                this.HighTotalFloatMinutesDefinition = MSPProjectExtensions.GetCustomProperty<int>(p, settingsPrefix + nameof(this.HighTotalFloatMinutesDefinition), loadedTFInMinutes);

            }
        }



        /// <summary>
        /// Seeds defaults: the identification method follows the original UseMSPCriticalPath
        /// setting (true when unset), meaning the MS Project critical field for true and an
        /// explicit item otherwise.
        /// </summary>
        private void SetupProjectLevelSettings()
        {
            Project p = this.prjApp.Application.ActiveProject;
            if (p != null) // Options.Settings has a hook
            {


                // try to derive setting from app SSISettings
                bool useMSPCritical = base.GetOriginalSetting(OriginalBRASATECAuditRegistrySetting.UseMSPCriticalPath, true);

                if (useMSPCritical)
                {
                    this.CriticalPathSettings.CriticalPathMethod = CriticalPathIdentificationMethod.MSProjectCriticalField;
                }
                else
                {
                    this.CriticalPathSettings.CriticalPathMethod = CriticalPathIdentificationMethod.ExplicitItem;
                }

                CriticalPathSettings.PathFocusTaskUniqueID = -1;

              
                string jsonString = JsonConvert.SerializeObject(this.CriticalPathSettings, Formatting.None);
                // GetProjectLevelSettings reads this key back right after, so what the project
                // holds under it then decides the loaded value.
                p.AddCustomProperty(settingsPrefix + nameof(this.CriticalPathSettings), jsonString);

                //iterate through properties of this class to find MSPTaskTypeDefinition items
                foreach (var pi in this.GetType().GetProperties().Where(i => i.PropertyType == typeof(MSPTaskTypeDefinition)))
                {
                    jsonString = JsonConvert.SerializeObject(pi.GetValue(this) as MSPTaskTypeDefinition, Formatting.None);
                    p.AddCustomProperty(settingsPrefix + pi.Name, jsonString);
                }

                //calculate high total float minute definition from a number of days
                int loadedTFInMinutes = MSPDurationUtilities.ConvertPrjDurationToMinutes(44, MSPDurationType.Days, p);                
                p.AddCustomProperty(settingsPrefix + nameof(this.HighTotalFloatMinutesDefinition), loadedTFInMinutes);
            }
        }
    }
}
