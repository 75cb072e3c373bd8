/*
 * Describes one schedule task by string ID and name, with a required task type, and string
 * references tying it to WBS, OBS, control account, work package, IMP element, SOW, subcontractor
 * and source subproject and task.
 */
using ElvaZa.IPMDAR.Enums;

namespace ElvaZa.IPMDAR
{
    public class IPMDAR_Task
    {
        public string ID { get; set; }
        public string Name { get; set; }
        public IPMDARTaskType TaskTypeID { get; set; }
        /// <summary>
        /// Subtype, planning level and earned value technique are nullable, so a task may leave
        /// them unset.
        /// </summary>
        public IPMDARTaskSubtype? TaskSubtypeID { get; set; }
        public TaskPlanningLevelID? TaskPlanningLevelID { get; set; }
        public string WBSElementID { get; set; }
        public string OBSElementID { get; set; }
        public string ControlAccountID { get; set; }
        public string WorkPackageID { get; set; }
        public string IMPElementID { get; set; }
        public string SOWReference { get; set; }
        public string SubcontractorReference { get; set; }
        public EarnedValueTechnique? EarnedValueTechniqueID { get; set; }
        public string OtherEarnedValueTechnique { get; set; }
        public string SourceSubprojectReference { get; set; }
        public string SourceTaskReference { get; set; }
        public string Comments { get; set; }
    }
}
