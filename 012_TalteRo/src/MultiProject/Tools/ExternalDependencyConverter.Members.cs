using MSProjectUtilities.MultiProject;
using TalteRo.MultiProject.Models;

namespace TalteRo.MultiProject.Tools
{
    public partial class ExternalDependencyConverter
    {
        private readonly IMSPIntegratedProjectHelper _mph;

        /// <summary>
        /// Logs one external link that became a handoff; a side the link record lacks is the task
        /// being converted.
        /// </summary>
        private void LogConvertedExternalLinkAndAddtoResult(ExternallyLinkedTaskInfo task, ExternalDependencyInfo dep, bool createdHandoffMilestone)
        {
            var from = dep.From ?? task;
            var to = dep.To ?? task;
            _conversionResult.ConvertedExternalLinks.Add(new ConvertedExternalLinkLog
            {
                FromUID = from.TaskIntegratedUniqueID,
                FromProject = from.ProjectName,
                FromName = from.TaskObj?.Name,
                ToUID = to.TaskIntegratedUniqueID,
                ToProject = to.ProjectName,
                ToName = to.TaskObj?.Name,
                LinkType = dep.LinkType.ToString(),
                Lag = dep.LagString,
                HandoffCodeAssigned = TempHandoffCode,
                HadToCreateHandoffMilestone = createdHandoffMilestone
            });
        }
    }
}
