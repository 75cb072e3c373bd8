/*
 * Holds the options for getting dates from other projects, for three directions: giver to
 * receiver, giver to giver and receiver to receiver. Each direction has an on/off flag and a
 * PjField naming the task field that receives the date. InitializeProperties first writes default
 * custom properties to the project and then reads all six back into the properties. SaveProperties
 * writes the current values back under the same names. Until InitializeProperties runs, the flags
 * are false and the fields hold the enum's zero value.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Prism.Mvvm;
using CyraVik.Common.Settings;
using System.ComponentModel;

namespace TalteRo.MultiProject
{
    public class SynchronizerHandoffGetSettings : MultiProjectSettingsClassBase<SyncGetProjectLevelPropertyName, SyncGetOldRegistryPropertyName>
    {
        public SynchronizerHandoffGetSettings() : base()
        {
            
        }

        /// <summary>
        /// Maps five current property names to the old names they replace. This class's
        /// InitializeProperties does not read this map.
        /// </summary>
        protected override void InitializeSettingsValuesDictionary()
        {
            _settingsValuesDictionary.Add(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetGiverToReceiverDateField, SyncGetOldRegistryPropertyName.cboGetOutputsToInputs);
            _settingsValuesDictionary.Add(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetFinishAnyMatchingGR, SyncGetOldRegistryPropertyName.ckGetFinishDatesFromRemoteProjects);
            _settingsValuesDictionary.Add(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetFinishAnyMatchingGRDateField, SyncGetOldRegistryPropertyName.cboGetFinishDates);
            _settingsValuesDictionary.Add(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetStartAnyMatchingGR, SyncGetOldRegistryPropertyName.ckGetStartDatesFromRemoteProjects);
            _settingsValuesDictionary.Add(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetStartAnyMatchingGRDateField, SyncGetOldRegistryPropertyName.cboGetStartDates);
        }

        private bool _getDatesGiversToReceivers;
        /// <summary>
        /// The flags raise change notifications through SetProperty, so bound views update. The
        /// PjField properties are plain auto-properties and raise none.
        /// </summary>
        public bool GetDatesGiversToReceivers
        {
            get => _getDatesGiversToReceivers;
            set => SetProperty(ref _getDatesGiversToReceivers, value);
        }
        public PjField GiverToReceiverDateField { get; set;  }

        private bool _getDatesGiversToGivers;
        public bool GetDatesGiversToGivers
        {
            get => _getDatesGiversToGivers;
            set => SetProperty(ref _getDatesGiversToGivers, value);
        }
        public PjField GiverToGiverDateField { get; set; }

        private bool _getDatesReceiversToReceivers;
        public bool GetDatesReceiversToReceivers
        {
            get => _getDatesReceiversToReceivers;
            set => SetProperty(ref _getDatesReceiversToReceivers, value);
        }
        public PjField ReceiverToReceiverDateField { get; set; }

        private void SynchronizerGettingOptions_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            
        }

        /// <summary>
        /// The defaults are giver to receiver on with the Start field, giver to giver off with
        /// Deadline, and receiver to receiver off with Start1. The key strings built here must
        /// match those in the reads below and in SaveProperties exactly, or a value is saved under
        /// one name and read under another.
        /// </summary>
        public override void InitializeProperties(Project prj)
        {
            prj.AddCustomProperty(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetDateGiverToReceiver.ToString(), true);
            prj.AddCustomProperty(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetGiverToReceiverDateField.ToString(), (int)PjField.pjTaskStart);
            prj.AddCustomProperty(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetDateGiverToGiver.ToString(), false);
            prj.AddCustomProperty(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetGiverToGiverDateField.ToString(), (int)PjField.pjTaskDeadline);
            prj.AddCustomProperty(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetDateReceiverToReceiver.ToString(), false);
            prj.AddCustomProperty(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetReceiverToRecieverDateField.ToString(), (int)PjField.pjTaskStart1);

            // Each read passes the same fallback as the default written above. The result is
            // therefore the same whether or not the property already existed.
            GetDatesGiversToReceivers = prj.GetCustomProperty<bool>(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetDateGiverToReceiver.ToString(), true);
            // Field settings are stored as int in the project and cast back to PjField when read.
            GiverToReceiverDateField = (PjField)prj.GetCustomProperty<int>(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetGiverToReceiverDateField.ToString(), (int)PjField.pjTaskStart);

            GetDatesGiversToGivers = prj.GetCustomProperty<bool>(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetDateGiverToGiver.ToString(), false);
            GiverToGiverDateField = (PjField)prj.GetCustomProperty<int>(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetGiverToGiverDateField.ToString(), (int)PjField.pjTaskDeadline);

            GetDatesReceiversToReceivers = prj.GetCustomProperty<bool>(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetDateReceiverToReceiver.ToString(),false);
            ReceiverToReceiverDateField = (PjField)prj.GetCustomProperty<int>(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetReceiverToRecieverDateField.ToString(),(int)PjField.pjTaskStart1);
        }

        /// <summary>
        /// Writes the three flags as bools and the three fields as their int values, in the same
        /// order and under the same names that InitializeProperties uses.
        /// </summary>
        public override void SaveProperties(Project prj)
        {
            prj.SetCustomProperty(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetDateGiverToReceiver.ToString(), GetDatesGiversToReceivers);
            prj.SetCustomProperty(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetGiverToReceiverDateField.ToString(), (int)GiverToReceiverDateField);
            prj.SetCustomProperty(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetDateGiverToGiver.ToString(), GetDatesGiversToGivers);
            prj.SetCustomProperty(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetGiverToGiverDateField.ToString(), (int)GiverToGiverDateField);
            prj.SetCustomProperty(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetDateReceiverToReceiver.ToString(), GetDatesReceiversToReceivers);
            prj.SetCustomProperty(SyncGetProjectLevelPropertyName.BRASATECMultiProjectSync_GetReceiverToRecieverDateField.ToString(), (int)ReceiverToReceiverDateField);
        }
    }
}
