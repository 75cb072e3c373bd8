/*
 * Holds handoff settings in two stores. Three per-project task fields (handoff code, giver flag
 * and receiver flag) are kept as custom project properties, and the giver and receiver aliases are
 * kept as ints in the registry. The constructor creates and loads the registry values;
 * InitializeProperties must run on a project before the field properties hold that project's
 * choices, and SaveProperties writes both stores back. Unlike the linker settings, alias changes
 * reach the registry only when SaveProperties is called.
 */
using MSProjectUtilities;
using Microsoft.Office.Interop.MSProject;
using CyraVik.Common.Registry;
using CyraVik.Common.Settings;
using CyraVik.Common;

namespace TalteRo.MultiProject
{
    public class MultiProjectHandoffSettings : MultiProjectSettingsClassBase<NewHandoffSettingsName, OldHanoffSettingsName>, IMultiProjectHandoffSettings
    {
        // Private Members ///////////////////////////////////////
        private GiverAlias _giverName;
        private ReceiverAlias _receiverName;

        // Properties /////////////////////////////////
        public PjField HandoffCodeField { get; set; }
        /// <summary>
        /// Flag fields chosen for givers and receivers; InitializeProperties defaults them to Flag9
        /// and Flag8.
        /// </summary>
        public PjField GiverFlagField { get; set; }
        public PjField ReceiverFlagField { get; set; }

        /// <summary>
        /// Alias enum held as an int under the GiverAlias registry value; it is seeded with 0.
        /// </summary>
        public GiverAlias GiverName
        {
            get
            {
                return _giverName;
            }
            set
            {
                SetProperty(ref _giverName, value);
            }
        }
        public ReceiverAlias ReceiverName
        {
            get
            {
                return _receiverName;
            }
            set
            {
                SetProperty(ref _receiverName, value);
            }
        }

        // Constructor
        public MultiProjectHandoffSettings(IAldeTix ssiApp) : base()
        {
            // Multi-project defaults key; the linker settings keep their values in a subkey below
            // it.
            _regPath = ssiApp.BaseRegistryPath + @"\Default Settings\Default Multi-Project Settings";
            
            // The key and its two values are created before reading so that the reads find
            // entries, each seeded with 0.
            SetupRegistryLevelSettings();
            GetRegistryLevelSettings();
        }


        /// <summary>
        /// Maps each of the three field settings to its old name; the aliases have no old name.
        /// </summary>
        protected override void InitializeSettingsValuesDictionary()
        {
            _settingsValuesDictionary.Add(NewHandoffSettingsName.BRASATECMultiProject_HandoffCodeField, OldHanoffSettingsName.SpIoTextField);
            _settingsValuesDictionary.Add(NewHandoffSettingsName.BRASATECMultiProject_GiverFlag, OldHanoffSettingsName.OutputFlag);
            _settingsValuesDictionary.Add(NewHandoffSettingsName.BRASATECMultiProject_ReceiverFlag, OldHanoffSettingsName.InputFlag);
        }

        public override void InitializeProperties(Project prj)
        {
            // Setup must precede the reads: it adds each property with its Text9, Flag9 or Flag8
            // default, then the reads pick up whatever the project holds.
            SetupProjectLevelSettings(prj);
            GetProjectLevelSettings(prj);
        }

        private void SetupProjectLevelSettings(Project prj)
        {
            AddCustomFieldPropToProject(prj, NewHandoffSettingsName.BRASATECMultiProject_HandoffCodeField, PjField.pjTaskText9, SettingStorageLocation.Registry);
            AddCustomFieldPropToProject(prj, NewHandoffSettingsName.BRASATECMultiProject_GiverFlag, PjField.pjTaskFlag9, SettingStorageLocation.Registry);
            AddCustomFieldPropToProject(prj, NewHandoffSettingsName.BRASATECMultiProject_ReceiverFlag, PjField.pjTaskFlag8, SettingStorageLocation.Registry);
        }

        private void SetupRegistryLevelSettings()
        {
            // The path is created first because both alias values live under it.
            RegistryHelper.CreateRegistryPath(_regPath);
            RegistryHelper.CreateRegistryKey(_regPath, nameof(GiverAlias), 0);
            RegistryHelper.CreateRegistryKey(_regPath, nameof(ReceiverAlias), 0);
        }

        private void GetProjectLevelSettings(Project prj)
        {
            HandoffCodeField = (PjField)prj.GetCustomProperty(NewHandoffSettingsName.BRASATECMultiProject_HandoffCodeField.ToString(), (int)PjField.pjTaskText9);
            GiverFlagField = (PjField)prj.GetCustomProperty(NewHandoffSettingsName.BRASATECMultiProject_GiverFlag.ToString(),(int)PjField.pjTaskFlag9);
            ReceiverFlagField = (PjField)prj.GetCustomProperty(NewHandoffSettingsName.BRASATECMultiProject_ReceiverFlag.ToString(), (int)PjField.pjTaskFlag8);
        }

        private void GetRegistryLevelSettings()
        {
            // Stored ints are cast to the alias enums without a range check, so an out-of-range
            // number yields an unnamed enum value.
            GiverName = (GiverAlias)RegistryHelper.GetRegistryKeyValue<int>(_regPath, nameof(GiverAlias), 0);
            ReceiverName = (ReceiverAlias)RegistryHelper.GetRegistryKeyValue<int>(_regPath, nameof(ReceiverAlias), 0);
        }

        /// <summary>
        /// Field choices go to the given project; aliases go to the registry and so are shared by
        /// every project.
        /// </summary>
        public override void SaveProperties(Project prj)
        {
            SaveProjectLevelSettings(prj);            
            SaveRegistryLevelSettings();
        }

        // /////////////////////////////////////////////
        // Save Active Project Properties  /////////////
        protected void SaveProjectLevelSettings(Project prj)
        {
            // Fields are stored as their int constants and cast back to PjField on read.
            prj.SetCustomProperty(NewHandoffSettingsName.BRASATECMultiProject_HandoffCodeField.ToString(), (int)HandoffCodeField);
            prj.SetCustomProperty(NewHandoffSettingsName.BRASATECMultiProject_GiverFlag.ToString(), (int)GiverFlagField);
            prj.SetCustomProperty(NewHandoffSettingsName.BRASATECMultiProject_ReceiverFlag.ToString(), (int)ReceiverFlagField);
        }

        // /////////////////////////////////////////////
        // Save Registry Settings ///////////////////////
        private void SaveRegistryLevelSettings()
        {
            RegistryHelper.SaveRegistryKeyValue(_regPath, nameof(GiverAlias), (int)GiverName);
            RegistryHelper.SaveRegistryKeyValue(_regPath, nameof(ReceiverAlias), (int)ReceiverName);
        }
        
    } // End MultiProjectHandoffSettings
}
