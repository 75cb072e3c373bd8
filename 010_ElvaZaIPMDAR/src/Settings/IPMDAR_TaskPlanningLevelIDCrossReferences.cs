/*
 * Lets users list the strings that stand for each task planning level: five observable string
 * lists, one per TaskPlanningLevelID value, each tagged with an EnumCrossReference index from 0 to
 * 4. GetPossibilitiesDictionary flattens the lists into a single lookup from string to level for
 * the base class.
 */
using ElvaZa.IPMDAR.Enums;
using System.Collections.Generic;

namespace ElvaZa.IPMDAR.Settings
{
    public class IPMDAR_TaskPlanningLevelIDCrossReferences : IPMDAR_CrossReferencesBase<TaskPlanningLevelID?>
    {
        [EnumCrossReference(0)] public System.Collections.ObjectModel.ObservableCollection<string> SummaryLevelPlanningPackage { get => summaryLevelPlanningPackage; set => SetProperty(ref summaryLevelPlanningPackage, value); }
        [EnumCrossReference(1)] public System.Collections.ObjectModel.ObservableCollection<string> ControlAccount { get => controlAccount; set => SetProperty(ref controlAccount, value); }
        [EnumCrossReference(2)] public System.Collections.ObjectModel.ObservableCollection<string> PlanningPackage { get => planningPackage; set => SetProperty(ref planningPackage, value); }
        [EnumCrossReference(3)] public System.Collections.ObjectModel.ObservableCollection<string> WorkPackage { get => workPackage; set => SetProperty(ref workPackage, value); }
        [EnumCrossReference(4)] public System.Collections.ObjectModel.ObservableCollection<string> Activity { get => activity; set => SetProperty(ref activity, value); }

        /// <summary>
        /// Uses Dictionary.Add, so a string that appears twice, either in one list or across two,
        /// throws ArgumentException. For example, ControlAccount = ["CA"] with WorkPackage = ["WP",
        /// "CA"] fails on the second "CA". Keys use the default case-sensitive comparer, so "ca"
        /// and "CA" are separate entries, and a null entry throws ArgumentNullException.
        /// </summary>
        protected override Dictionary<string, TaskPlanningLevelID?> GetPossibilitiesDictionary()
        {
            var output = new Dictionary<string, TaskPlanningLevelID?>();

            // A list set to null through its setter makes this foreach throw
            // NullReferenceException.
            foreach (var value in SummaryLevelPlanningPackage)
            {
                output.Add(value, TaskPlanningLevelID.SUMMARY_LEVEL_PLANNING_PACKAGE);
            }

            foreach (var value in ControlAccount)
            {
                output.Add(value, TaskPlanningLevelID.CONTROL_ACCOUNT);
            }

            foreach (var value in PlanningPackage)
            {
                output.Add(value, TaskPlanningLevelID.PLANNING_PACKAGE);
            }

            foreach (var value in WorkPackage)
            {
                output.Add(value, TaskPlanningLevelID.WORK_PACKAGE);
            }

            foreach (var value in Activity)
            {
                output.Add(value, TaskPlanningLevelID.ACTIVITY);
            }

            return output;
        }

        /// <summary>
        /// Initialized to empty lists, so a new instance yields an empty dictionary rather than
        /// failing.
        /// </summary>
        private System.Collections.ObjectModel.ObservableCollection<string> summaryLevelPlanningPackage = new System.Collections.ObjectModel.ObservableCollection<string>();
        private System.Collections.ObjectModel.ObservableCollection<string> controlAccount = new System.Collections.ObjectModel.ObservableCollection<string>();
        private System.Collections.ObjectModel.ObservableCollection<string> planningPackage = new System.Collections.ObjectModel.ObservableCollection<string>();
        private System.Collections.ObjectModel.ObservableCollection<string> workPackage = new System.Collections.ObjectModel.ObservableCollection<string>();
        private System.Collections.ObjectModel.ObservableCollection<string> activity = new System.Collections.ObjectModel.ObservableCollection<string>();
    }
}
