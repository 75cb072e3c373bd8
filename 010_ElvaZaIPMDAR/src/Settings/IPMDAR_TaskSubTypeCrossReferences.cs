/*
 * Maps user-entered strings to task subtype values. Each of the four string collections lists the
 * strings that stand for one subtype, and the override of GetPossibilitiesDictionary flattens them
 * into a single lookup from string to subtype. Replacing a whole collection goes through
 * SetProperty and raises a change notification, but adding to or removing from a collection does
 * not pass through the setter.
 */
using ElvaZa.IPMDAR.Enums;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace ElvaZa.IPMDAR.Settings
{
    public class IPMDAR_TaskSubTypeCrossReferences : IPMDAR_CrossReferencesBase<IPMDARTaskSubtype?>
    {
        /// <summary>
        /// Each collection starts empty, so a new instance produces an empty dictionary.
        /// </summary>
        private ObservableCollection<string> riskMitigationTask = new ObservableCollection<string>();
        [EnumCrossReference(0)]
        public ObservableCollection<string> RiskMitigationTask
        {
            get { return riskMitigationTask; }
            set
            {
                SetProperty(ref riskMitigationTask, value);
            }
        }

        private ObservableCollection<string> scheduleVisibilityTask = new ObservableCollection<string>();
        [EnumCrossReference(1)]
        public ObservableCollection<string> ScheduleVisibilityTask
        {
            get { return scheduleVisibilityTask; }
            set
            {
                SetProperty(ref scheduleVisibilityTask, value);
            }
        }

        private ObservableCollection<string> scheduleMargin = new ObservableCollection<string>();
        [EnumCrossReference(2)]
        public ObservableCollection<string> ScheduleMargin
        {
            get { return scheduleMargin; }
            set
            {
                SetProperty(ref scheduleMargin, value);
            }
        }

        private ObservableCollection<string> contractualMilestone = new ObservableCollection<string>();
        [EnumCrossReference(3)]
        public ObservableCollection<string> ContractualMilestone
        {
            get { return contractualMilestone; }
            set
            {
                SetProperty(ref contractualMilestone, value);
            }
        }




        public IPMDAR_TaskSubTypeCrossReferences() : base()
        {
        }

        /// <summary>
        /// Uses Add, so a string that appears twice, whether in one collection or across two,
        /// throws ArgumentException, and a null string throws ArgumentNullException. The default
        /// comparer is case-sensitive, so strings that differ only in case are separate keys that
        /// can map to different subtypes.
        /// </summary>
        protected override Dictionary<string, IPMDARTaskSubtype?> GetPossibilitiesDictionary()
        {
            var possibilityDict = new Dictionary<string, IPMDARTaskSubtype?>();
            foreach (var item in RiskMitigationTask) { possibilityDict.Add(item, IPMDARTaskSubtype.RISK_MITIGATION_TASK); }
            foreach (var item in ScheduleVisibilityTask) { possibilityDict.Add(item, IPMDARTaskSubtype.SCHEDULE_VISIBILITY_TASK); }
            foreach (var item in ScheduleMargin) { possibilityDict.Add(item, IPMDARTaskSubtype.SCHEDULE_MARGIN); }
            foreach (var item in ContractualMilestone) { possibilityDict.Add(item, IPMDARTaskSubtype.CONTRACTUAL_MILESTONE); }

            return possibilityDict;
        }
    }
}
