/*
 * Holds the shared settings for schedule health audits, and each of the four options raises change
 * notification through SetProperty. Only ExclusionFlagField is kept per project, as the custom
 * property "SSIAudits_ExclusionFlagField" on the active project. Its default comes from legacy
 * values in the current user's registry and in project properties, read by GetOriginalSetting. The
 * IMSPApp constructor seeds and loads that property before it starts listening for changes. The
 * parameterless constructor only resolves the application from the container and starts listening.
 */
using MSProjectUtilities;
using Newtonsoft.Json;
using Prism.Ioc;
using CyraVik.Common.Registry;
using TalteRo.Settings;
using System;
using System.ComponentModel;
using Task = Microsoft.Office.Interop.MSProject.Task;

namespace TalteRo.ScheduleHealth
{
    public abstract class ScheduleHealthSettingsBase : BRASATECSettingsBase, IScheduleHealthSettings
    {
        private bool excludeInactiveTasks;
        private bool observeExclusionFlag;
        private Microsoft.Office.Interop.MSProject.PjField exclusionFlagField;
        private OperationOption runFor;

        /// <summary>
        /// This field determines whether to include inactive task in this audit or not
        /// </summary>
        public bool ExcludeInactiveTasks { get => excludeInactiveTasks; set => SetProperty(ref excludeInactiveTasks, value); }

        /// <summary>
        /// This field determines whether to evaluate the task exclusion flag in this audit or not
        /// </summary>
        public bool ObserveExclusionFlag { get => observeExclusionFlag; set => SetProperty(ref observeExclusionFlag, value); }

        /// <summary>
        /// The task exclusion flag field
        /// </summary>
        public Microsoft.Office.Interop.MSProject.PjField ExclusionFlagField { get => exclusionFlagField; set => SetProperty(ref exclusionFlagField, value); }

        /// <summary>
        /// Tells the audits whether to run for the entire schedule (all tasks) or only the selected tasks
        /// </summary>
        public OperationOption RunFor { get => runFor; set => SetProperty(ref runFor, value); }

        protected readonly Microsoft.Office.Interop.MSProject.Application prjApp;
        private string basePrefix;

        /// <summary>
        /// Project-level settings are not loaded here; GetSettings reads them when it is called.
        /// </summary>
        public ScheduleHealthSettingsBase() : base()
        {
            var container = ContainerLocator.Container;
            prjApp = container.Resolve<IMSPApp>().Application;
            basePrefix = "SSIAudits_";

            PropertyChanged += ScheduleHealthSettingsBase_PropertyChanged;
        }

        public ScheduleHealthSettingsBase(IMSPApp mspApp) : base()
        {
            // basePrefix must be set before the two calls below, because they build the custom
            // property name from it.
            basePrefix = "SSIAudits_";
            prjApp = mspApp.Application;
            SetupProjectLevelSettings();
            GetProjectLevelSettings();

            // Subscribing only after the load keeps the initial ExclusionFlagField assignment from
            // being written straight back to the project.
            PropertyChanged += ScheduleHealthSettingsBase_PropertyChanged;
        }

        /// <summary>
        /// Only ExclusionFlagField changes are saved to the project; the other three options raise
        /// notification but are not stored here. With no active project, the save is skipped.
        /// </summary>
        private void ScheduleHealthSettingsBase_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            switch(e.PropertyName)
            {
                case "ExclusionFlagField": 
                    var prj = prjApp.Application.ActiveProject;
                    prj?.SetCustomProperty($"{basePrefix}ExclusionFlagField", ExclusionFlagField);
                    break;
                default:
                    break;
            }
        }

        private void SetupProjectLevelSettings()
        {
            var prj = prjApp.Application.ActiveProject;
            if (prj != null)
            {
                // pjTaskFlag10 is the fallback when no legacy exclusion field resolves.
                var originalValue = GetOriginalSetting(OriginalBRASATECAuditRegistrySetting.ExclusionField, Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag10);

                prj.AddCustomProperty($"{basePrefix}ExclusionFlagField", originalValue);
            }
        }

        protected override void GetSettings()
        {
            GetProjectLevelSettings();
        }

        private void GetProjectLevelSettings()
        {
            var prj = prjApp.Application.ActiveProject;
            if (prj != null)
            {
                var originalValue = GetOriginalSetting(OriginalBRASATECAuditRegistrySetting.ExclusionField, Microsoft.Office.Interop.MSProject.PjField.pjTaskFlag10);

                // The legacy-derived field is handed to GetCustomProperty as its fallback value.
                ExclusionFlagField = prj.GetCustomProperty($"{basePrefix}ExclusionFlagField", originalValue);
            }
        }

        /// <summary>
        /// Looks up a legacy setting and returns defaultValue when nothing specific is found;
        /// settings without a case here also return it. For the field cases, T and defaultValue
        /// must convert to and from PjField, and an active project is required. Both callers in
        /// this class check for one first.
        /// </summary>
        protected T GetOriginalSetting<T>(OriginalBRASATECAuditRegistrySetting originalSetting, T defaultValue)
        {
            string path = @"HKEY_CURRENT_USER\SOFTWARE\VB and VBA Program Settings\SSI_Audits\Settings";
            var returnValue = defaultValue;

            switch(originalSetting)
            {
                case OriginalBRASATECAuditRegistrySetting.IncludeInactiveTasks:
                    returnValue = RegistryHelper.GetRegistryKeyValue<T>(path, "ckIncludeInactive", defaultValue);
                    break;
                case OriginalBRASATECAuditRegistrySetting.ObserveExclusionFlag:
                    returnValue = RegistryHelper.GetRegistryKeyValue<T>(path, "ExcludeFlag", defaultValue);
                    break;
                case OriginalBRASATECAuditRegistrySetting.IncludeMilestones:
                    returnValue = RegistryHelper.GetRegistryKeyValue<T>(path, "UseMilestones", defaultValue);
                    break;
                case OriginalBRASATECAuditRegistrySetting.IncludeTasksNotBaselined:
                    returnValue = RegistryHelper.GetRegistryKeyValue<T>(path, "UseNoBaseline", defaultValue);
                    break;
                case OriginalBRASATECAuditRegistrySetting.RunFor:
                    // The legacy store keeps only a yes/no flag, so T becomes SelectedTasks when
                    // UseSelected is true and otherwise stays at defaultValue.
                    var useSelectedTasks = RegistryHelper.GetRegistryKeyValue<bool>(path, "UseSelected", false);

                    if (useSelectedTasks)
                    {
                        returnValue = (T)Convert.ChangeType(OperationOption.SelectedTasks, typeof(T));
                    }
                    else
                    {
                        returnValue = defaultValue;
                    }
                    break;
                case OriginalBRASATECAuditRegistrySetting.ErrorLogField:
                case OriginalBRASATECAuditRegistrySetting.ExclusionField:
                    // Field cases round-trip through the field name. The default constant is
                    // turned into its name, a project custom property ("ErrorLog" or
                    // "ExcludeFlag") may replace that name, and the name is turned back into a
                    // task field constant.
                    var fldName = prjApp.Application.FieldConstantToFieldName((Microsoft.Office.Interop.MSProject.PjField)Convert.ChangeType(defaultValue, typeof(Microsoft.Office.Interop.MSProject.PjField)));

                    if(originalSetting == OriginalBRASATECAuditRegistrySetting.ErrorLogField)
                    {
                        fldName = prjApp.Application.ActiveProject.GetCustomProperty("ErrorLog", fldName);
                    }

                    if (originalSetting == OriginalBRASATECAuditRegistrySetting.ExclusionField)
                    {
                        fldName = prjApp.Application.ActiveProject.GetCustomProperty("ExcludeFlag", fldName);
                    }

                    try
                    {
                        // A name that doesn't resolve to a task field, or a failed conversion to
                        // T, falls back to defaultValue.
                        returnValue = (T)Convert.ChangeType(prjApp.Application.FieldNameToFieldConstant2(fldName, Microsoft.Office.Interop.MSProject.PjFieldType.pjTask), typeof(T));
                    }
                    catch (Exception)
                    {
                        returnValue = defaultValue;
                    }
                    break;
                case OriginalBRASATECAuditRegistrySetting.UseMSPCriticalPath:
                    // This setting lives under a different registry key from all the others.
                    path = @"HKEY_CURRENT_USER\SOFTWARE\VB and VBA Program Settings\SSITraceTools\AuditSettings";
                    returnValue = RegistryHelper.GetRegistryKeyValue<T>(path, "optMSPCPID", defaultValue);
                    break;
            }

            return returnValue;
        }
    }
}
