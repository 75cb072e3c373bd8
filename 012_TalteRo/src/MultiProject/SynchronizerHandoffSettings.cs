/*
 * Holds the handoff synchronizer settings. One flag is kept in the registry and the others are
 * custom properties of a Microsoft Project file. The constructor builds the registry path, seeds
 * the flag from the older setting, reads it back and only then starts saving later changes.
 * InitializeProperties, called with a project, lets the three nested option objects set up their
 * own properties first, then creates and reads this class's ones. SaveProperties writes them all
 * back the same way.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using CyraVik.Common;
using CyraVik.Common.Registry;
using Prism.Mvvm;
using System.ComponentModel;
using System.Threading.Tasks;

namespace TalteRo.MultiProject
{
    public class SynchronizerHandoffSettings : MultiProjectSettingsClassBase<SyncCommonHandoffNewPropertyName, SyncCommonHandoffOldPropertyName>
    {
        /// <summary>
        /// BRASATEC Multi-Project Sync Key Task Types
        /// </summary>
        public IMultiProjectHandoffSettings IdentificationOptions
        {
            get => _identificationOptions;
            set => SetProperty(ref _identificationOptions, value);
        }
        private IMultiProjectHandoffSettings _identificationOptions;

        /// <summary>
        /// Set of options for identifying the receiver handoff code.
        /// </summary>
        public SynchronizerHandoffPostSettings PostingOptions
        {
            get => _postingOptions;
            set => SetProperty(ref _postingOptions, value);
        }
        private SynchronizerHandoffPostSettings _postingOptions;

        /// <summary>
        /// Set of options for identifying the giver handoff code.
        /// </summary>
        public SynchronizerHandoffGetSettings GettingOptions
        {
            get => _gettingOptions;
            set => SetProperty(ref _gettingOptions, value);
        }
        private SynchronizerHandoffGetSettings _gettingOptions;
        
        /// <summary>
        /// Inicates whether BRASATEC Project Sync Milestones should be marked 100% complete when receiver handoffs are 100% complete. Save/Get to Registry.
        /// </summary>
        public bool MarkReceiverMilestonesComplete
        {
            get => _markReceiverMilestonesComplete;
            set => SetProperty(ref _markReceiverMilestonesComplete, value);
        }
        private bool _markReceiverMilestonesComplete;

        public bool LogSyncNotes
        {
            get => _logSyncNotes;
            set => SetProperty(ref _logSyncNotes, value);
        }
        private bool _logSyncNotes;

        /// <summary>
        /// Unlike the flags above, SyncLogField raises no PropertyChanged, so bound views are not
        /// told when it changes.
        /// </summary>
        public PjField SyncLogField { get; set; }
        
        public SynchronizerHandoffSettings(IMultiProjectHandoffSettings baseHandoffSettings, IAldeTix brasatecApp)
        {
            // _regPath is inherited, and every registry read and write in this class uses it.
            _regPath = brasatecApp.BaseRegistryPath + "\\Default Settings\\Default Multi-Project Settings\\Synchronizer Settings";

            IdentificationOptions = baseHandoffSettings;
            PostingOptions = new SynchronizerHandoffPostSettings();
            GettingOptions = new SynchronizerHandoffGetSettings();

            // Setup runs first so the key is created before it is read, seeded from the older
            // setting with true passed as the default.
            SetupRegistryLevelSettings();
            GetRegistryLevelSettings();

            // The handler is attached only after the initial read, so loading the stored value
            // does not immediately write it back to the registry.
            PropertyChanged += SynchronizerHandoffSettings_PropertyChanged;
        }

        private void SynchronizerHandoffSettings_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Only MarkReceiverMilestonesComplete is saved here. LogSyncNotes and SyncLogField are
            // saved by SaveProperties.
            if (e.PropertyName == "MarkReceiverMilestonesComplete")
                RegistryHelper.SaveRegistryKeyValue(_regPath,
                    "MarkReceiverMilestonesComplete",
                    MarkReceiverMilestonesComplete);
        }

        protected override void InitializeSettingsValuesDictionary()
        {
            // Adds three pairs, each linking a new property name to its older name. This is an
            // override, so the base class decides when it runs.
            _settingsValuesDictionary.Add(SyncCommonHandoffNewPropertyName.BRASATECMultiProjectSync_MarkReceiversComplete, SyncCommonHandoffOldPropertyName.ckPassPct);
            _settingsValuesDictionary.Add(SyncCommonHandoffNewPropertyName.BRASATECMultiProjectSync_LogSyncTransactions, SyncCommonHandoffOldPropertyName.ckLogSync);
            _settingsValuesDictionary.Add(SyncCommonHandoffNewPropertyName.BRASATECMultiProjectSync_SyncLogField, SyncCommonHandoffOldPropertyName.cboSyncLog);
        }

        private void SetupRegistryLevelSettings()
        {
            RegistryHelper.CreateRegistryKey(_regPath,
                "MarkReceiverMilestonesComplete",
                GetOldRegistrySetting(SyncCommonHandoffNewPropertyName.BRASATECMultiProjectSync_MarkReceiversComplete, true));
        }

        private void GetRegistryLevelSettings()
        {
            MarkReceiverMilestonesComplete = RegistryHelper.GetRegistryKeyValue(_regPath,
                "MarkReceiverMilestonesComplete",
                true);
        }

        public override void InitializeProperties(Project prj)
        {
            // The nested option objects initialize their properties before this class does. Setup
            // then comes before Get, so each property exists when it is read.
            IdentificationOptions.InitializeProperties(prj);
            PostingOptions.InitializeProperties(prj);
            GettingOptions.InitializeProperties(prj);

            SetupProjectLevelSettings(prj);
            GetProjectLevelSettings(prj);
        }

        private void SetupProjectLevelSettings(Project prj)
        {
            // Logging defaults to false. The log field defaults to the older setting, or to Text10
            // if there is none, stored as the integer field number.
            prj.AddCustomProperty(SyncCommonHandoffNewPropertyName.BRASATECMultiProjectSync_LogSyncTransactions.ToString(), false);
            prj.AddCustomProperty(SyncCommonHandoffNewPropertyName.BRASATECMultiProjectSync_SyncLogField.ToString(), GetOldRegistrySetting(SyncCommonHandoffNewPropertyName.BRASATECMultiProjectSync_SyncLogField, (int)PjField.pjTaskText10));
        }

        private void GetProjectLevelSettings(Project prj)
        {
            LogSyncNotes = prj.GetCustomProperty(
                    SyncCommonHandoffNewPropertyName.BRASATECMultiProjectSync_LogSyncTransactions.ToString(),
                    false);

            // The stored integer is cast back to a PjField; the default pjTaskText10, for example,
            // round-trips through its int value.
            SyncLogField = (PjField)prj.GetCustomProperty(
                    SyncCommonHandoffNewPropertyName.BRASATECMultiProjectSync_SyncLogField.ToString(),
                    (int)PjField.pjTaskText10);
        }

        public override void SaveProperties(Project prj)
        {
            IdentificationOptions.SaveProperties(prj);
            PostingOptions.SaveProperties(prj);
            GettingOptions.SaveProperties(prj);

            // The log field is written as an int, matching how GetProjectLevelSettings reads it
            // back.
            prj.SetCustomProperty(SyncCommonHandoffNewPropertyName.BRASATECMultiProjectSync_LogSyncTransactions.ToString(), LogSyncNotes);
            prj.SetCustomProperty(SyncCommonHandoffNewPropertyName.BRASATECMultiProjectSync_SyncLogField.ToString(), (int)SyncLogField);
        }
    }
}
