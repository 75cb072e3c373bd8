/*
 * Picks the Assignment object to use for a given field: custom fields are re-fetched by UniqueID
 * from the owning task's or resource's Assignments collection, and all other fields use the passed
 * assignment unchanged.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.Utilities;
using System.Threading.Tasks;

namespace MSProjectUtilities.Extensions
{
    public static partial class MSPAssignmentExtensions
    {
        private static Assignment GetCorrectAssignmentObject(Assignment asg, PjAssignmentField field)
        {
            Assignment assignment;

            if (MSPAssignmentUtilities.IsAssignmentFieldCustom(field))
            {
                // Task-usage custom fields resolve through the task; every other custom field
                // resolves through the resource.
                if (MSPAssignmentUtilities.IsAssignmentFieldFromTaskUsage(field))
                    assignment = asg.Task.Assignments[asg.UniqueID];
                else
                    assignment = asg.Resource.Assignments[asg.UniqueID];
            }
            else
                assignment = asg;

            return assignment;
        }
    }
}
