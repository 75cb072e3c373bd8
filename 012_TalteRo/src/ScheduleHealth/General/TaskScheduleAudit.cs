using MSProjectUtilities;
using Microsoft.Office.Interop.MSProject;

namespace TalteRo.ScheduleHealth.General
{
	/// <summary>
	/// Specific kind of schedule health audit applies to only tasks.
	/// </summary>
	public abstract class TaskScheduleAudit : ScheduleAudit
	{
		#region == Fields ==
		// Backing fields for task type filter
		private bool runOnSummaries;
		private bool runOnMilestones;
		private bool runOnTasks;

		// Backing fields for completion status filter
		private bool runOnZeroPercentComplete;
		private bool runOnInProgress;
		private bool runOn100PercentComplete;

		// Backing fields for Baseline filter
		private bool runOnlyOnBaselined;
		#endregion


		#region == Properties ==
		/// <summary>
		/// Indicates whether the user wants to include summary tasks.
		/// </summary>
		public bool RunOnSummaries
		{
			get
			{
				return runOnSummaries;
			}
			set
			{
				// Prism's SetProperty stores the value and raises PropertyChanged only when the
				// value actually differs.
				this.SetProperty(ref runOnSummaries, value);
			}
		}


		/// <summary>
		/// Indicates whether the user wants to include milestone tasks.
		/// </summary>
		public bool RunOnMilestones
		{
			get
			{
				return runOnMilestones;
			}
			set
			{
				this.SetProperty(ref runOnMilestones, value);
			}
		}


		/// <summary>
		/// Indicates whether the user wants to include regular tasks.
		/// </summary>
		public bool RunOnTasks
		{
			get
			{
				return runOnTasks;
			}
			set
			{
				this.SetProperty(ref runOnTasks, value);
			}
		}


		/// <summary>
		/// Indicates whether the user wants to include tasks with 0% complete.
		/// </summary>
		public bool RunOnZeroPercentComplete
		{
			get
			{
				return runOnZeroPercentComplete;
			}
			set
			{
				this.SetProperty(ref runOnZeroPercentComplete, value);
			}
		}


		/// <summary>
		/// Indicates whether the user wants to include tasks that are in progress.
		/// </summary>
		public bool RunOnInProgress
		{
			get
			{
				return runOnInProgress;
			}
			set
			{
				this.SetProperty(ref runOnInProgress, value);
			}
		}


		/// <summary>
		/// Indicates whether the user wants to include tasks that are 100% complete.
		/// </summary>
		public bool RunOn100PercentComplete
		{
			get
			{
				return runOn100PercentComplete;
			}
			set
			{
				this.SetProperty(ref runOn100PercentComplete, value);
			}
		}


		/// <summary>
		/// Indicates whether the user wants to include tasks with a baseline.
		/// </summary>
		public bool RunOnlyOnBaselined
		{
			get
			{
				return runOnlyOnBaselined;
			}
			set
			{
				this.SetProperty(ref runOnlyOnBaselined, value);
			}
		}
		#endregion


		#region == Methods ==
		/// <summary>
		/// Runs the specific audit against a task.
		/// </summary>
		/// <param name="t">Task to audit</param>
		/// <returns>The result of auditing the task</returns>
		public abstract AuditedItemResult Run(Task t);


		/// <summary>
		/// Runs the specific audit against a task to determine if the audit should be applied to it.
		/// </summary>
		/// <param name="t">Task to audit</param>
		/// <returns><c>True</c> if the universal filters passed in this audit do not block it</returns>
		public bool ItemIsAuditable(Task t)
		{
			// If we're filtering for baseline tasks only and this task IS NOT a baseline task, don't run
			if (RunOnlyOnBaselined && !t.HasBaseline(PjBaselines.pjBaseline))
			{
				// Only the primary baseline is checked. A task saved only to a numbered baseline
				// counts as having no baseline here.
				return false;
			}

			// If this is a summary task and we do not want summary tasks, return false
			else if (!RunOnSummaries && t.Summary == true)
			{
				return false;
			}

			// If this is a milestone (other than a summary task we want) and we do not want milestones, return false
			else if (!RunOnMilestones && t.Milestone == true && (t.Summary == false || !RunOnSummaries))
			{
				// A summary task that is also a milestone stays in when summaries are wanted, even
				// with milestones off, because the summary choice wins for it. With summaries off,
				// it was already dropped above.
				return false;
			}

			// If this task IS NOT summary OR milestone AND we do not want regular tasks, return false
			else if (!RunOnTasks && t.Summary == false && t.Milestone == false)
			{
				// A task is ordinary only when it is neither a summary nor a milestone. So with
				// all three type flags off, no task can pass.
				return false;
			}

			// If the percent-complete is 0 and we do not want 0 percent-complete tasks, return false
			else if (!RunOnZeroPercentComplete && t.PercentComplete == 0)
			{
				// Type filters run before completion filters. Because each branch rejects at once,
				// the order changes which check rejects a task but never whether it passes.
				return false;
			}

			// If the percent-complete is greater than 0, but also less than 100, and we don't want in-progress tasks, return false
			else if (!RunOnInProgress && t.PercentComplete > 0 && t.PercentComplete < 100)
			{
				// The three completion checks split percent complete into 0, between 0 and 100,
				// and 100. Every task falls into exactly one of them, so turning all three off
				// rejects everything.
				return false;
			}

			// If the percent-complete is 100, and we don't want completed tasks, return false
			else if (!RunOn100PercentComplete && t.PercentComplete == 100)
			{
				return false;
			}

			// This task met the universal filter criteria
			else
			{
				// A task reaches this point only if no enabled exclusion matched it.
				return true;
			}
		}
		#endregion
	}
}
