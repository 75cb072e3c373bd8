/*
 * Holds one dependency between two Project tasks on a directional path, with its source task,
 * target task, Project dependency and driving slack.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;

namespace TalteRo.DependencyAnalysis.DirectionalPath
{
	public class DirectionalPathDependency : PathDependencyBase<DirectionalPathTask>
	{
		public int LevelingDelayDrivingSlackOffset { get; set; }
		public int ConstraintDrivingSlackOffset { get; set; }
		public int ConstraintIgnoredDrivingSlack { get; set; }
		public int LevelingDelayIgnoredDrivingSlack { get; set; }

		public static DirectionalPathDependency Create(Microsoft.Office.Interop.MSProject.Task fromTask, Microsoft.Office.Interop.MSProject.Task toTask, TaskDependency taskDep)
		{
			// Only the base members are filled here; the four slack offset and ignored-slack
			// values stay 0 until a caller sets them.
			return new DirectionalPathDependency { FromMSPTask = fromTask, ToMSPTask = toTask, MSPDependency = taskDep, DrivingSlack = taskDep.DrivingSlack(false) };
		}
	}
}
