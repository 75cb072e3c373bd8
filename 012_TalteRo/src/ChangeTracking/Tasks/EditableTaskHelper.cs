/*
 * Answers whether an editable task holds any dependency or assignment changes. Added collections
 * are read through the interface for both task kinds. Deleted and changed collections are checked
 * only when the task is a ChangedPrjTask.
 */
namespace TalteRo.ChangeTracking.Tasks
{
    internal static class EditableTaskHelper
    {
        internal static bool GetHasTrackedDependencies(IEditablePrjTask editableTrackedTask)
        {
            bool hasDepChanges = false;

            if (editableTrackedTask.AddedPredecessors.Count > 0 || editableTrackedTask.AddedSuccessors.Count > 0)
            {
                hasDepChanges = true;
            }
            // For an AddedPrjTask, only its added predecessors and successors decide the result
            // here. Its deleted and changed dependency dictionaries are not read.
            if (editableTrackedTask is ChangedPrjTask changedTask)
            {
                if (changedTask.DeletedPredecessors.Count > 0 || changedTask.DeletedSuccessors.Count > 0 ||
                    changedTask.ChangedPredecessors.Count > 0 || changedTask.ChangedSuccessors.Count > 0)
                {
                    hasDepChanges = true;
                }
            }

            return hasDepChanges;
        }

        internal static bool GetHasTrackedAssignments(IEditablePrjTask editableTrackedTask)
        {
            bool hasAssignmentChanges = false;

            if (editableTrackedTask.AddedAssignments.Count > 0)
            {
                hasAssignmentChanges = true;
            }
            // Likewise, an AddedPrjTask counts here only through AddedAssignments.
            if (editableTrackedTask is ChangedPrjTask changedTask)
            {
                if (changedTask.DeletedAssignments.Count > 0 ||
                    changedTask.ChangedAssignments.Count > 0)
                {
                    hasAssignmentChanges = true;
                }
            }

            return hasAssignmentChanges;
        }
    }
}
