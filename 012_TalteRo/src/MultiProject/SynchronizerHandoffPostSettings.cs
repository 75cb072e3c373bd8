/*
 * Holds the options for posting dates from the active project to others, for three directions:
 * giver to giver, giver to receiver and receiver to receiver. Each direction has an on/off flag
 * and a PjField naming the task field to write. InitializeProperties seeds each project property
 * from the old registry values through the base helpers, with built-in defaults. It then reads the
 * six properties back into this object. SaveProperties writes them back under the same names.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Prism.Mvvm;
using CyraVik.Common.Registry;
using CyraVik.Common.Settings;

namespace TalteRo.MultiProject
{
    public class SynchronizerHandoffPostSettings : MultiProjectSettingsClassBase<SyncPostProjectLevelPropertyName, SyncPostOldRegistryPropertyName>
    {
        /// <summary>
        /// Backing fields for the three flags, so SetProperty can raise change notifications.
        /// </summary>
        private bool _postDateGiverToGiver;
        private bool _postDateGiverToReceiver;
        private bool _postDateReceiverToReceiver;

        public SynchronizerHandoffPostSettings() : base()
        {
           
        }

        /// <summary>
        /// Maps all six current post property names to their old registry value names.
        /// GetOldRegistrySetting and AddCustomFieldPropToProject look names up here, and First() in
        /// those helpers throws for any name that is missing.
        /// </summary>
        protected override void InitializeSettingsValuesDictionary()
        {
            _settingsValuesDictionary.Add(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostDateGiverToGiver, SyncPostOldRegistryPropertyName.ckPostOutputDatesFromActiveProjectToOutputs);
            _settingsValuesDictionary.Add(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostGiverToGiverDateField, SyncPostOldRegistryPropertyName.cboPostOutputToOutput);
            _settingsValuesDictionary.Add(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostDateGiverToReceiver, SyncPostOldRegistryPropertyName.ckPostOutputDatesFromActiveProjectToInputs);
            _settingsValuesDictionary.Add(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostGiverToReceiverDateField, SyncPostOldRegistryPropertyName.cboPostOutputsToInputs);
            _settingsValuesDictionary.Add(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostDateReceiverToReceiver, SyncPostOldRegistryPropertyName.ckPostInputDatesFromActiveProjectToInputs);
            _settingsValuesDictionary.Add(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostReceiverToReceiverDateField, SyncPostOldRegistryPropertyName.cboPostInputToInput);
        }

        /// <summary>
        /// The flags notify bindings on change. The PjField properties do not.
        /// </summary>
        public bool PostDateGiverToGiver { get => _postDateGiverToGiver; set => SetProperty(ref _postDateGiverToGiver, value); }
        public PjField GiverToGiverDateField { get; set;  }
        public bool PostDateGiverToReceiver { get =>_postDateGiverToReceiver; set => SetProperty(ref _postDateGiverToReceiver, value); }
        public PjField GiverToReceiverDateField { get; set;  }
        public bool PostDateReceiverToReceiver { get =>_postDateReceiverToReceiver; set => SetProperty(ref _postDateReceiverToReceiver, value); }
        public PjField ReceiverToReceiverDateField { get; set;  }

        public override void InitializeProperties(Project prj)
        {
            // The bool default is the old registry value for this setting, or false as the
            // helper's default. The type parameter is inferred as bool from that argument.
            prj.AddCustomProperty(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostDateGiverToGiver.ToString(), GetOldRegistrySetting(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostDateGiverToGiver, false));
            // The field setting goes through the base helper. That helper reads the old registry
            // text, accepts either a numeric code or a field name, and falls back to Deadline if
            // resolving it throws.
            AddCustomFieldPropToProject(prj, SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostGiverToGiverDateField, PjField.pjTaskDeadline, SettingStorageLocation.Registry);
            // Giver to receiver posting defaults to on, and its field to Start.
            prj.AddCustomProperty(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostDateGiverToReceiver.ToString(), GetOldRegistrySetting(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostDateGiverToReceiver, true));
            AddCustomFieldPropToProject(prj, SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostGiverToReceiverDateField, PjField.pjTaskStart, SettingStorageLocation.Registry);
            prj.AddCustomProperty(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostDateReceiverToReceiver.ToString(), GetOldRegistrySetting(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostDateReceiverToReceiver, false));
            // Receiver to receiver defaults to off, and its field to Start1.
            AddCustomFieldPropToProject(prj, SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostReceiverToReceiverDateField, PjField.pjTaskStart1, SettingStorageLocation.Registry);

            // After seeding, each value is read back from the project. Field settings are stored
            // as int and cast back to PjField.
            PostDateGiverToGiver = prj.GetCustomProperty<bool>(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostDateGiverToGiver.ToString(),  false);
            GiverToGiverDateField = (PjField)prj.GetCustomProperty<int>(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostGiverToGiverDateField.ToString(),  (int)PjField.pjTaskDeadline);

            PostDateGiverToReceiver = prj.GetCustomProperty<bool>(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostDateGiverToReceiver.ToString(), true);
            GiverToReceiverDateField = (PjField)prj.GetCustomProperty<int>(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostGiverToReceiverDateField.ToString(), (int)PjField.pjTaskStart);

            PostDateReceiverToReceiver = prj.GetCustomProperty<bool>(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostDateReceiverToReceiver.ToString(),  false);
            ReceiverToReceiverDateField = (PjField)prj.GetCustomProperty<int>(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostReceiverToReceiverDateField.ToString(),  (int)PjField.pjTaskStart);

        }

        /// <summary>
        /// Writes the current flags and fields under the same names InitializeProperties reads. The
        /// fields are written as int so they read back the same way.
        /// </summary>
        public override  void SaveProperties(Project prj)
        {
            prj.SetCustomProperty(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostDateGiverToGiver.ToString(), PostDateGiverToGiver);
            prj.SetCustomProperty(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostGiverToGiverDateField.ToString(), (int)GiverToGiverDateField);
            prj.SetCustomProperty(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostDateGiverToReceiver.ToString(), PostDateGiverToReceiver);
            prj.SetCustomProperty(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostGiverToReceiverDateField.ToString(), (int)GiverToReceiverDateField);
            prj.SetCustomProperty(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostDateReceiverToReceiver.ToString(), PostDateReceiverToReceiver);
            prj.SetCustomProperty(SyncPostProjectLevelPropertyName.BRASATECMultiProjectSync_PostReceiverToReceiverDateField.ToString(), (int)ReceiverToReceiverDateField);
        }




    }
}
