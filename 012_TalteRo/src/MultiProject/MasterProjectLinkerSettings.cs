/*
 * Holds the linker's settings, which are split between two stores. MarkReceiverMilestonesComplete
 * lives in the registry under the linker key. The constructor seeds that value from the old
 * setting, loads it, and only then subscribes to PropertyChanged, so every later change is written
 * straight back. The link-log and date-copy field choices are per-project custom properties, read
 * by InitializeProperties and written by SaveProperties. SaveProperties also copies the registry
 * flag into the project.
 */
using MSProjectUtilities;
using Microsoft.Office.Interop.MSProject;
using CyraVik.Common.Registry;
using CyraVik.Common.Settings;
using CyraVik.Common;

namespace TalteRo.MultiProject
{   
    public class MasterProjectLinkerSettings : MultiProjectSettingsClassBase<NewLinkSettingName, OldLinkSettingName>
    {
        /// <summary>
        /// Backing fields written through SetProperty, whose PropertyChanged notification the
        /// constructor's handler listens for.
        /// </summary>
        private bool _markReceiverMilestonesComplete;
        private bool _copyHandoffDates;
        private bool _logLinkNotes;
        private bool _keepExistingConstraints;

        // Properties /////////////////////////////////

        /// <summary>
        /// Application wide setting for marking matched receiver tasks as completed
        /// </summary>
        public bool MarkReceiverMilestonesComplete
        {
            get
            {
                return _markReceiverMilestonesComplete;
            }
            set
            {
                SetProperty(ref _markReceiverMilestonesComplete, value);
            }
        }

        /// <summary>
        /// Application wide setting for copying handoff dates between cross-linked handoff tasks
        /// </summary>
        public bool CopyHandoffDates
        {
            get
            {
                return _copyHandoffDates;
            }
            set
            {
                SetProperty(ref _copyHandoffDates, value);
            }
        }
        /// <summary>
        /// Task date field tied to date copying; defaults to Date10.
        /// </summary>
        public PjField DateCopyField { get; set; }

        public bool LogLinkNotes
        {
            get
            {
                return _logLinkNotes;
            }
            set
            {
                SetProperty(ref _logLinkNotes, value);
            }
        }
        /// <summary>
        /// Task text field chosen for link notes; InitializeProperties defaults it to Text10 and
        /// SaveProperties stores it as its int constant.
        /// </summary>
        public PjField LinkLogField { get; set; }
        public bool KeepExistingConstraints
        {
            get
            {
                return _keepExistingConstraints;
            }
            set
            {
                SetProperty(ref _keepExistingConstraints, value);
            }
        }

        // Constructor
        public MasterProjectLinkerSettings(IAldeTix ssiApp) : base()
        {
            // Registry key for linker settings, a subkey of the multi-project defaults key used by
            // the handoff settings.
            _regPath = ssiApp.BaseRegistryPath + @"\Default Settings\Default Multi-Project Settings\Linker Settings";
            // These three flags start false on every construction; none of them is read from or
            // written to the registry in this class.
            KeepExistingConstraints = false;
            LogLinkNotes = false;
            CopyHandoffDates = false;

            // Seeding comes before loading so the read can find a value seeded from the old
            // setting rather than only its own fallback.
            SetupRegistryLevelSettings();
            GetRegistryLevelSettings();

            // Subscribed last, so the defaults and the registry load above do not write back; from
            // here on each change to MarkReceiverMilestonesComplete is saved at once.
            PropertyChanged += MasterProjectLinkerSettings_PropertyChanged;
        }

        private void MasterProjectLinkerSettings_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // Only this flag is persisted on change; changes to the other properties raise the
            // event but cause no registry write.
            if (e.PropertyName == nameof(this.MarkReceiverMilestonesComplete))
            {
                RegistryHelper.SaveRegistryKeyValue(_regPath, nameof(this.MarkReceiverMilestonesComplete), this.MarkReceiverMilestonesComplete);
            }
        }

        /// <summary>
        /// Pairs the two settings that have an old name: the receivers-complete flag and the
        /// link-log text field.
        /// </summary>
        protected override void InitializeSettingsValuesDictionary()
        {
            _settingsValuesDictionary.Add(NewLinkSettingName.BRASATECMultiProjectLink_MarkReceiversComplete, OldLinkSettingName.ckPassPct);
            _settingsValuesDictionary.Add(NewLinkSettingName.BRASATECMultiProjectLink_LinkLogTextField, OldLinkSettingName.LinkNotes);
        }

        private void SetupRegistryLevelSettings()
        {
            // The old receivers-complete value, with true passed as the default, becomes the seed
            // for the registry value.
            RegistryHelper.CreateRegistryKey(_regPath, nameof(this.MarkReceiverMilestonesComplete), GetOldRegistrySetting<bool>(NewLinkSettingName.BRASATECMultiProjectLink_MarkReceiversComplete, true));
        }

        private void GetRegistryLevelSettings()
        {
            // Reads the flag back with true as the fallback, matching the seed default above.
            MarkReceiverMilestonesComplete = RegistryHelper.GetRegistryKeyValue<bool>(_regPath, nameof(this.MarkReceiverMilestonesComplete), true);
        }

        public override void InitializeProperties(Project prj)
        {
            // Adds the project property for the link-log field, defaulting to Text10, before it is
            // read back below.
            AddCustomFieldPropToProject(prj, NewLinkSettingName.BRASATECMultiProjectLink_LinkLogTextField, PjField.pjTaskText10, SettingStorageLocation.Registry);

            LinkLogField = (PjField)prj.GetCustomProperty(NewLinkSettingName.BRASATECMultiProjectLink_LinkLogTextField.ToString(), (int)PjField.pjTaskText10);

            // Seeds the date-copy field with Date10; it has no old-name mapping, so nothing is
            // migrated for it.
            prj.AddCustomProperty(NewLinkSettingName.BRASATECMultiProjectLink_DateCopyField.ToString(), (int)PjField.pjTaskDate10);
            DateCopyField = (PjField)prj.GetCustomProperty(NewLinkSettingName.BRASATECMultiProjectLink_DateCopyField.ToString(), (int)PjField.pjTaskDate10);
        }

        public override void SaveProperties(Project prj)
        {
            // The registry flag is also stored as a project property; CopyHandoffDates,
            // LogLinkNotes and KeepExistingConstraints are not saved here.
            prj.SetCustomProperty(NewLinkSettingName.BRASATECMultiProjectLink_MarkReceiversComplete.ToString(), MarkReceiverMilestonesComplete);

            prj.SetCustomProperty(NewLinkSettingName.BRASATECMultiProjectLink_LinkLogTextField.ToString(), (int)LinkLogField);
            prj.SetCustomProperty(NewLinkSettingName.BRASATECMultiProjectLink_DateCopyField.ToString(), (int)DateCopyField);
        }


    } // End MasterProjectLinkerSettings
}
