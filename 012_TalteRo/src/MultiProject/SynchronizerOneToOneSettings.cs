/*
 * Holds the one-to-one sync options for a Microsoft Project file: which task field holds the
 * one-to-one ID and which values get copied. The constructor sets the defaults.
 * InitializeProperties adds each custom property with its default and then loads them.
 * SaveProperties writes the current values back under the same names.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Prism.Mvvm;
using System.Linq;

namespace TalteRo.MultiProject
{
    public class SynchronizerOneToOneSettings : BindableBase
    {
        /// <summary>
        /// A plain property, so unlike the flags it raises no PropertyChanged. It is saved to the
        /// project as its int field number.
        /// </summary>
        public PjField PUIDField { get; set; }

        /// <summary>
        /// Determines whether BRASATEC Multi-Project Sync should synchronize the task duration from the Giver to the Receiver.
        /// </summary>
        public bool SyncDurations
        {
            // Each flag setter uses SetProperty, which updates the field and raises
            // PropertyChanged only when the value changes, so bound views refresh.
            get => _syncDurations;
            set => SetProperty(ref _syncDurations, value);
        }
        private bool _syncDurations;

        /// <summary>
        /// Determines whether BRASATEC Multi-Project Sync should synchronize the task actual start from the Giver to the Receiver.
        /// </summary>
        public bool SyncActualStarts
        {
            get => _syncActualStarts;
            set => SetProperty(ref _syncActualStarts, value);
        }
        private bool _syncActualStarts;

        /// <summary>
        /// Determines whether BRASATEC Multi-Project Sync should synchronize the task actual finish from the Giver to the Receiver.
        /// </summary>
        public bool SyncActualFinishes
        {
            get => _syncActualFinishes;
            set => SetProperty(ref _syncActualFinishes, value);
        }
        private bool _syncActualFinishes;

        /// <summary>
        /// Determines whether BRASATEC Multi-Project Sync should synchronize the task physical percent completes from the Giver to the Receiver.
        /// </summary>
        public bool SyncPhysicalPercentCompletes
        {
            get => _syncPhysicalPercentCompletes;
            set => SetProperty(ref _syncPhysicalPercentCompletes, value);
        }
        private bool _syncPhysicalPercentCompletes;

        public bool SyncConstraints
        {
            get => _syncConstraints;
            set => SetProperty(ref _syncConstraints, value);
        }
        private bool _syncConstraints;

        /// <summary>
        /// These defaults match the ones passed to AddCustomProperty and GetCustomProperty below:
        /// Text12 for the ID field and false for every flag.
        /// </summary>
        public SynchronizerOneToOneSettings()
        {
            PUIDField = PjField.pjTaskText12;
            SyncDurations = false;
            SyncActualStarts = false;
            SyncActualFinishes = false;
            SyncPhysicalPercentCompletes = false;
            SyncConstraints = false;
        }

        public void InitializeProperties(Project prj)
        {
            // Each property is added with the same default that the read below falls back to. A
            // project without these settings therefore ends up with Text12 and every flag false.
            prj.AddCustomProperty(OneToOneSettingNames.BRASATECMultiProjectSync_OneToOneCodeField.ToString(),
                (int)PjField.pjTaskText12);
            prj.AddCustomProperty(OneToOneSettingNames.BRASATECMultiProjectSync_OneToOneSyncDurations.ToString(),
                false);
            prj.AddCustomProperty(OneToOneSettingNames.BRASATECMultiProjectSync_OneToOneSyncActualStarts.ToString(),
                false);
            prj.AddCustomProperty(OneToOneSettingNames.BRASATECMultiProjectSync_OneToOneSyncActualFinishes.ToString(),
                false);
            prj.AddCustomProperty(OneToOneSettingNames.BRASATECMultiProjectSync_OneToOneSyncPhysicalPctCompletes.ToString(),
                false);
            prj.AddCustomProperty(OneToOneSettingNames.BRASATECMultiProjectSync_OneToOneSyncConstraints.ToString(),
                false);

            // Loading goes through the setters, so a flag whose stored value differs from its
            // current one raises PropertyChanged. The field number is cast back from int to
            // PjField.
            PUIDField = (PjField)prj.GetCustomProperty(OneToOneSettingNames.BRASATECMultiProjectSync_OneToOneCodeField.ToString(), (int)PjField.pjTaskText12);
            SyncDurations = prj.GetCustomProperty(OneToOneSettingNames.BRASATECMultiProjectSync_OneToOneSyncDurations.ToString(), false);
            SyncActualStarts = prj.GetCustomProperty(OneToOneSettingNames.BRASATECMultiProjectSync_OneToOneSyncActualStarts.ToString(), false);
            SyncActualFinishes = prj.GetCustomProperty(OneToOneSettingNames.BRASATECMultiProjectSync_OneToOneSyncActualFinishes.ToString(), false);
            SyncPhysicalPercentCompletes = prj.GetCustomProperty(OneToOneSettingNames.BRASATECMultiProjectSync_OneToOneSyncPhysicalPctCompletes.ToString(), false);
            SyncConstraints = prj.GetCustomProperty(OneToOneSettingNames.BRASATECMultiProjectSync_OneToOneSyncConstraints.ToString(), false);
        }

        /// <summary>
        /// Writes every value under the names InitializeProperties reads, with the field as its int
        /// number, so a later InitializeProperties on the same project restores them.
        /// </summary>
        public void SaveProperties(Project prj)
        {
            prj.SetCustomProperty(OneToOneSettingNames.BRASATECMultiProjectSync_OneToOneCodeField.ToString(),
                (int)PUIDField);
            prj.SetCustomProperty(OneToOneSettingNames.BRASATECMultiProjectSync_OneToOneSyncDurations.ToString(),
                SyncDurations);
            prj.SetCustomProperty(OneToOneSettingNames.BRASATECMultiProjectSync_OneToOneSyncActualStarts.ToString(),
                SyncActualStarts);
            prj.SetCustomProperty(OneToOneSettingNames.BRASATECMultiProjectSync_OneToOneSyncActualFinishes.ToString(),
                SyncActualFinishes);
            prj.SetCustomProperty(OneToOneSettingNames.BRASATECMultiProjectSync_OneToOneSyncPhysicalPctCompletes.ToString(),
                SyncPhysicalPercentCompletes);
            prj.SetCustomProperty(OneToOneSettingNames.BRASATECMultiProjectSync_OneToOneSyncConstraints.ToString(),
                SyncConstraints);
        }
    }
}
