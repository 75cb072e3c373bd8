/*
 * Builds a task group in a Microsoft Project file on a given field, replacing any earlier group of
 * the same name, and colors its header rows.
 */
using MSProjectUtilities;
using Microsoft.Office.Interop.MSProject;

namespace TalteRo.DependencyAnalysis
{
    public class TraceToolsService
    {
        public TraceToolsService()
        {
        }

        public void BuildGroup(Project prj, string fieldName, bool separateParallelPaths, bool showSummaries)
        {
            // A blank field name leaves the project's groups unchanged.
            if(!string.IsNullOrWhiteSpace(fieldName))
            {
                foreach (Group2 grp in prj.TaskGroups2)
                {
                    // The name comparison ignores case, so any earlier copy is removed before the
                    // new group is added under the same name.
                    if (grp.Name.ToLower() == "brasatec path analysis")
                    {
                        grp.Delete();
                    }
                }

                var taskGroup = prj.TaskGroups2.Add("BRASATEC Path Analysis", fieldName);
                taskGroup.MaintainHierarchy = showSummaries;
                taskGroup.GroupCriteria[1].FontColor = PjColor.pjColorAutomatic;
                if (separateParallelPaths)
                {
                    // With parallel paths separated, level one groups on a fixed-length prefix of
                    // the field text, set by GroupInterval, and level two groups on the full
                    // value, taking level one's font size.
                    taskGroup.GroupCriteria[1].GroupOn = PjGroupOn.pjGroupOnTextPrefix;
                    taskGroup.GroupCriteria[1].GroupInterval = 9;
                    taskGroup.GroupCriteria.AddEx(fieldName, true);
                    taskGroup.GroupCriteria[2].FontSize = taskGroup.GroupCriteria[1].FontSize;
                    taskGroup.GroupCriteria[2].FontColor = PjColor.pjColorAutomatic;
                }

                taskGroup.GroupCriteria[1].CellColorEx = MSPColorService.GetMSPColorIntFromHex("#DAA628");
                taskGroup.GroupCriteria[1].FontColor = PjColor.pjBlack;

                if (separateParallelPaths)
                {
                    taskGroup.GroupCriteria[2].CellColorEx = MSPColorService.GetMSPColorIntFromHex("#1B2956");
                    taskGroup.GroupCriteria[2].FontColor = PjColor.pjWhite;
                }
            }
        }       
    }
}
