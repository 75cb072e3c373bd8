/*
 * Lists the kinds of change a user can accept, each with a readable label in its Description
 * attribute; IAcceptableTrackedChange exposes one of these as EventType. The members fall into
 * task, dependency, assignment, field and plan-snapshot groups.
 */
using System.Threading.Tasks;

namespace TalteRo.ChangeTracking
{
    [System.ComponentModel.TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
    public enum AcceptableChangeType
    {
        [System.ComponentModel.Description("Added Task")]
        AddedTask,
        [System.ComponentModel.Description("Deleted Task")]
        DeletedTask,

        [System.ComponentModel.Description("Added Dependency")]
        AddedDependency,
        [System.ComponentModel.Description("Deleted Dependency")]
        DeletedDependency,
        [System.ComponentModel.Description("Changed Dependency")]
        ChangedDependency,

        [System.ComponentModel.Description("Added Assignment")]
        AddedAssignment,
        [System.ComponentModel.Description("Deleted Assignment")]
        DeletedAssignment,
        [System.ComponentModel.Description("Changed Assignment")]
        ChangedAssignment,
        /// <summary>
        /// Field edits are split by owner, task or assignment, matching the two ChangedFieldValue
        /// specializations that ISSIChangeImporter accepts.
        /// </summary>
        [System.ComponentModel.Description("Changed Task Field")]
        ChangedTaskField,
        [System.ComponentModel.Description("Changed Assignment Field")]
        ChangedAssignmentField,

        /// <summary>
        /// The three snapshot kinds pair with AcceptSetBaselinePlan, AcceptSetInterimPlan and
        /// AcceptClearedInterimPlan on ISSIChangeImporter.
        /// </summary>
        [System.ComponentModel.Description("Set Baseline Plan")]
        SetBaselinePlan,

        [System.ComponentModel.Description("Set Interim Plan")]
        SetInterimPlan,

        [System.ComponentModel.Description("Cleared Interim Plan")]
        ClearedInterimPlan,


    }
}
