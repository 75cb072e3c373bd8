using MSProjectUtilities.MultiProject;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities
{
	public static class MSPDependencyUtilities
	{
		/// <summary>
		/// Compares two Dependency objects and returns true if their characteristics match, otherwise false.
		/// </summary>
		/// <param name="tDep1"></param>
		/// <param name="tDep2"></param>
		/// <returns>A bool value that indicates whether or not the TaskDependency objects are the same</returns>
		public static bool AreDependenciesTheSame(TaskDependency tDep1, TaskDependency tDep2)
		{
			// The checks run cheapest first and return false at the first difference. Task names
			// and project names are compared ignoring case, while dates are compared exactly.
			bool isSame = true;
			// Check Dependency Link Lag.
			if (tDep1.Lag != tDep2.Lag || tDep1.LagType != tDep2.LagType)
			{
				return false;
			}
			// Check Dependency Type.
			if (tDep1.Type != tDep2.Type)
			{
				return false;
			}
			// Check Dependency From Task Name.
			if (!string.Equals(tDep1.From.Name, tDep2.From.Name, StringComparison.OrdinalIgnoreCase))
			{
				return false;
			}
			// Check Dependency From Task Start Date.
			if (tDep1.From.Start != tDep2.From.Start)
			{
				return false;
			}
			// Check Dependency From Task Finish Date.
			if (tDep1.From.Finish != tDep2.From.Finish)
			{
				return false;
			}
			// Check Dependency From Task Project Name.
			if (!string.Equals(tDep1.From.ProjectWithoutExtension(), tDep2.From.ProjectWithoutExtension(), StringComparison.OrdinalIgnoreCase))
			{
				return false;
			}
			// Check Dependency To Task Name.
			if (!string.Equals(tDep1.To.Name, tDep2.To.Name, StringComparison.OrdinalIgnoreCase))
			{
				return false;
			}
			// Check Dependency To Task Start Date.
			if (tDep1.To.Start != tDep2.To.Start)
			{
				return false;
			}
			// Check Dependency To Task Finish Date.
			if (tDep1.To.Finish != tDep2.To.Finish)
			{
				return false;
			}
			// Check Dependency To Task Project Name.
			if (!string.Equals(tDep1.To.ProjectWithoutExtension(), tDep2.To.ProjectWithoutExtension(), StringComparison.OrdinalIgnoreCase))
			{
				return false;
			}
			return isSame;
		}

		/// <summary>
		/// This compares only lag, lag unit and link type, with no check on which tasks are linked.
		/// </summary>
		public static bool DependenciesHaveSameProperties(TaskDependency tDep1, TaskDependency tDep2)
		{
			bool isSame = true;
			// Check Dependency Link Lag.
			if (tDep1.Lag != tDep2.Lag || tDep1.LagType != tDep2.LagType)
			{
				return false;
			}
			// Check Dependency Type.
			if (tDep1.Type != tDep2.Type)
			{
				return false;
			}
			return isSame;
		}

		public static bool DependenciesHaveSameDates(TaskDependency tDep1, TaskDependency tDep2)
		{
			bool isSame = true;
			// Check Dependency From Task Start Date.
			if (tDep1.From.Start != tDep2.From.Start)
			{
				return false;
			}
			// Check Dependency From Task Finish Date.
			if (tDep1.From.Finish != tDep2.From.Finish)
			{
				return false;
			}
			// Check Dependency To Task Start Date.
			if (tDep1.To.Start != tDep2.To.Start)
			{
				return false;
			}
			// Check Dependency To Task Finish Date.
			if (tDep1.To.Finish != tDep2.To.Finish)
			{
				return false;
			}
			return isSame;
		}

		/// <summary>
		/// Calendars are compared with the != operator, which for COM objects compares references
		/// rather than calendar contents.
		/// </summary>
		public static bool DependenciesHaveSameCalendars(TaskDependency tDep1, TaskDependency tDep2)
		{
			bool isSame = true;
			// Check Dependency From Task Calendar.
			if (tDep1.From.Calendar != tDep2.From.Calendar)
			{
				return false;
			}
			// Check Dependency To Task Calendar.
			if (tDep1.To.Calendar != tDep2.To.Calendar)
			{
				return false;
			}
			return isSame;
		}

		public static bool DependenciesHaveSameProjects(TaskDependency tDep1, TaskDependency tDep2)
		{
			bool isSame = true;
			// Check Dependency From Task Project Name.
			if (!string.Equals(tDep1.From.ProjectWithoutExtension(), tDep2.From.ProjectWithoutExtension(), StringComparison.OrdinalIgnoreCase))
			{
				return false;
			}
			// Check Dependency To Task Project Name.
			if (!string.Equals(tDep1.To.ProjectWithoutExtension(), tDep2.To.ProjectWithoutExtension(), StringComparison.OrdinalIgnoreCase))
			{
				return false;
			}
			return isSame;
		}

		public static bool DependenciesHaveSameTaskNames(TaskDependency tDep1, TaskDependency tDep2)
		{
			bool isSame = true;
			// Check Dependency From Task Name.
			if (!string.Equals(tDep1.From.Name, tDep2.From.Name, StringComparison.OrdinalIgnoreCase))
			{
				return false;
			}
			// Check Dependency To Task Name.
			if (!string.Equals(tDep1.To.Name, tDep2.To.Name, StringComparison.OrdinalIgnoreCase))
			{
				return false;
			}
			return isSame;
		}

		public static int GetDependencyIDInt(string dependencyString)
		{
			int i;
			if (int.TryParse(dependencyString, out i))
			{
				return i;
			}
			// Text like "12FS+2d" fails TryParse, so only the first run of digits is taken as the
			// ID. With no digits at all, Value is empty and int.Parse throws FormatException.
			i = int.Parse(Regex.Match(dependencyString, @"\d+").Value);
			return i;
		}

		public static PjTaskLinkType GetDependencyType(string dependencyString)
		{
			PjTaskLinkType type = PjTaskLinkType.pjFinishToStart;
			dependencyString = dependencyString.ToUpper();
			if (dependencyString.Contains("SS"))
			{
				type = PjTaskLinkType.pjStartToStart;
			}
			// The checks run in sequence and the last match wins. "SF" is tested after "SS" and
			// "FF", so text holding more than one code resolves to the later one. Text with none
			// of the codes keeps the Finish-to-Start default.
			if (dependencyString.Contains("FF"))
			{
				type = PjTaskLinkType.pjFinishToFinish;
			}
			if (dependencyString.Contains("SF"))
			{
				type = PjTaskLinkType.pjStartToFinish;
			}
			return type;
		}

		public static string GetDependencyLagString(string dependencyString)
		{
			string lagString = string.Empty;
			// With no sign the result is empty, meaning zero lag. For example, "FS+2d" gives "2d",
			// "SS-1d" gives "-1d" and "FS" gives "".
			if (dependencyString.Contains("+"))
			{
				lagString = dependencyString.Substring(dependencyString.IndexOf("+") + 1);
			}
			// When both signs appear, the "-" branch runs last and overwrites the "+" result. The
			// minus sign is kept in the result, while a leading "+" is dropped.
			if (dependencyString.Contains("-"))
			{
				lagString = dependencyString.Substring(dependencyString.IndexOf("-"));
			}
			return lagString;
		}

		/// <summary>
		/// Gets the driving slack for a dependency.
		/// </summary>
		/// <param name="dependency">The dependency to evaluate (pred -> succ)</param>
		/// <param name="useFromCalendar">Indicates if the calendar associated with the predecessor should be used (otherwise, the successor calendar will be used).</param>
		public static int GetDrivingSlack(TaskDependency dependency, bool useFromCalendar = false)
		{
			if (dependency == null)
			{
				return 0;
			}
			Task pred = dependency.From;
			Task succ = dependency.To;
			if (dependency.From == null || dependency.To == null)
			{
				return 0;
			}
			// Get the Calendar for this task, so that lag is calculated as it should be.
			Calendar calendar;
			if (useFromCalendar)
			{
				calendar = pred.TaskCalendar();
			}
			else
			{
				calendar = succ.TaskCalendar();
			}
			// Without a calendar, working-time differences cannot be measured, so zero slack is
			// reported.
			if (calendar == null)
			{
				return 0;
			}
			// Finish-to-Start is the baseline, compared against the successor's start. The switch
			// below moves the anchor and target for the other link types.
			DateTime prevEndOrStart = dependency.From.ScheduledFinish;
			DateTime currEndOrStart = dependency.To.ScheduledStart;
			int dep_lag;
			// Get the lag amount from this dependency.
			if (dependency.LagType == PjFormatUnit.pjPercent)
			{
				// A percent lag is scaled by the predecessor's scheduled duration and truncated
				// toward zero. For example, 50 with a duration of 480 gives 240.
				dep_lag = (int)(double)((dependency.Lag / 100d) * pred.ScheduledDuration);
			}
			else
			{
				dep_lag = dependency.Lag;
			}
			// Get the Application object from the Dependency object.
			Application prjApp = dependency.GetApplication();
			// The predecessor anchor is Finish for FF/FS and Start for SF/SS. The successor target
			// is Finish for FF/SF and Start for FS/SS. An unknown type keeps the Finish-to-Start
			// dates with no lag applied.
			switch (dependency.Type)
			{
				case PjTaskLinkType.pjFinishToFinish:
					prevEndOrStart = GetDepEarliestDate(prevEndOrStart, dep_lag, calendar, prjApp, dependency.IsLagElapsed());
					currEndOrStart = (DateTime)succ.Finish;
					break;
				case PjTaskLinkType.pjFinishToStart:
					prevEndOrStart = GetDepEarliestDate(prevEndOrStart, dep_lag, calendar, prjApp, dependency.IsLagElapsed());
					break;
				case PjTaskLinkType.pjStartToFinish:
					prevEndOrStart = GetDepEarliestDate(
						(DateTime)pred.Start,
						dep_lag,
						calendar, prjApp, dependency.IsLagElapsed());
					currEndOrStart = (DateTime)succ.Finish;
					break;
				case PjTaskLinkType.pjStartToStart:
					prevEndOrStart = GetDepEarliestDate(
						(DateTime)pred.Start,
						dep_lag,
						calendar, prjApp, dependency.IsLagElapsed());
					break;
				default:
					break;
			}
			int drivingSlack;
			// DateDifference is always called with the earlier date first, and the sign is
			// restored afterwards. A negative result means the successor sits before the point the
			// link requires.
			if (prevEndOrStart < currEndOrStart)
			{
				drivingSlack = (int)prjApp.DateDifference(prevEndOrStart, currEndOrStart, calendar);
			}
			else
			{
				drivingSlack = -(int)prjApp.DateDifference(currEndOrStart, prevEndOrStart, calendar);
			}
			return drivingSlack;
		}

		public static DateTime GetDepEarliestDate(DateTime baseDate, int lagMinutes, Calendar calendar,
		Application prjApp, bool elapsedMinutes = false)
		{
			// Sentinel dates and missing calendar or application objects skip the shift entirely,
			// so the base date comes back unchanged.
			if (baseDate == DateTime.MinValue || baseDate == DateTime.MaxValue || calendar == null || prjApp == null)
			{
				return baseDate;
			}
			// Elapsed lag ignores the calendar and adds plain clock minutes. Working lag goes
			// through DateAdd or DateSubtract so that non-working time is skipped.
			if (elapsedMinutes)
			{
				return baseDate.AddMinutes(lagMinutes);
			}
			else if (lagMinutes > 0)
			{
				return prjApp.DateAdd(baseDate, lagMinutes, calendar);
			}
			else if (lagMinutes == 0)
			{
				return baseDate;
			}
			else
			{
				// DateSubtract takes a positive amount, so the negative lag is flipped. For
				// example, -60 subtracts 60 working minutes.
				return prjApp.DateSubtract(baseDate, Math.Abs(lagMinutes), calendar);
			}
		}

		/// <summary>
		/// Determines if the creation of the passed in dependency would cause a circular dependency error.
		/// </summary>
		public static bool WouldCreateCircularDependency(Task pred, Task succ, IMSPIntegratedProjectHelper mph)
		{
			bool wouldCreateCircularDependency = false;

			if (pred != null && succ != null)
			{
				// Get the Predecessor's [Start] and [Finish] dates.
				// If the days are closer to the Project Start,
				// then load the Predecessor's Predecessor UIDs; otherwise the Successor's Successor UIDs.
				List<int> depUIDs = new List<int>();

				Project prj = pred.ProjectObject();
				// The Day values are whole days, so a tie sends the search down the successor
				// branch.
				TimeSpan startDays = ((DateTime)pred.Start) - ((DateTime)prj.ProjectStart);
				TimeSpan finishDays = (DateTime)prj.ProjectFinish - ((DateTime)pred.Finish);

				int succULID;
				// Only one side is searched to keep the walk short. A predecessor nearer the
				// project start searches its upstream chain, otherwise the successor's downstream
				// chain is searched. Either way, a loop exists when the other task is already
				// reachable.
				if (startDays.Days < finishDays.Days)
				{
					LoadDependencyUIDs(pred, mph, true, ref depUIDs);
					succULID = mph.GetTaskUID(succ);
				}
				else
				{
					LoadDependencyUIDs(succ, mph, false, ref depUIDs);
					succULID = mph.GetTaskUID(pred);
				}

				if (depUIDs.Contains(succULID))
				{
					wouldCreateCircularDependency = true;
				}
			}

			return wouldCreateCircularDependency;
		}

		private static void LoadDependencyUIDs(Task t, IMSPIntegratedProjectHelper mph, bool preds, ref List<int> deps)
		{
			Microsoft.Office.Interop.MSProject.Tasks depTasks;
			if (preds)
			{
				depTasks = t.PredecessorTasks;
			}
			else
			{
				depTasks = t.SuccessorTasks;
			}
			if (depTasks.Count > 0)
			{
				foreach (Task depTask in depTasks)
				{
					int depTaskUID = mph.GetTaskUID(depTask);
					// The visited check stops repeat visits and infinite recursion on links that
					// already loop. Each UID is added before recursing, so every task is expanded
					// once.
					if (!deps.Contains(depTaskUID))
					{
						deps.Add(depTaskUID);
						LoadDependencyUIDs(depTask, mph, preds, ref deps);
					}
				}
			}
		}

		/// <summary>
		/// Retrieves the ULID of all Predecessor (or Successor) dependent tasks of the specified Task object.
		/// </summary>
		/// <param name="t">The Task being evaluated.</param>
		/// <param name="depDir">The direction of dependency to evaluate.</param>
		/// <param name="mph">Object that derives from IMSPIntegratedProjectHelper</param>
		/// <returns></returns>
		public static int[] GetAllDependencyUIDs(Task t, MSPDependencyDirection depDir, IMSPIntegratedProjectHelper mph)
		{
			Dictionary<int, Task> depDictionary = GetDependencyDictionary(t, depDir, mph);
			return depDictionary.Keys.ToArray();
		}

		/// <summary>
		/// Retrieves a collection of all Predecessor (or Successor) dependent tasks of the specified Task object.
		/// </summary>
		/// <param name="t">The Task being evaluated.</param>
		/// <param name="depDir">The direction of dependency to evaluate.</param>
		/// <param name="mph">Object that derives from IMSPIntegratedProjectHelper, for getting a Task's ULID.</param>
		/// <returns></returns>
		public static Task[] GetAllDependencyTasks(Task t, MSPDependencyDirection depDir, IMSPIntegratedProjectHelper mph)
		{
			Dictionary<int, Task> depDictionary = GetDependencyDictionary(t, depDir, mph);
			return depDictionary.Values.ToArray();
		}

		public static Dictionary<int, Task> GetDependencyDictionary(Task t, MSPDependencyDirection depDir, IMSPIntegratedProjectHelper mph)
		{
			Dictionary<int, Task> depDictionary = new Dictionary<int, Task>();
			// The Predecessors and Successors text fields are checked first, so an empty field
			// returns an empty dictionary without touching the task collections.
			if (depDir == MSPDependencyDirection.Predecessor && String.IsNullOrWhiteSpace(t.Predecessors))
			{
				return depDictionary; // No predecessors, so none to retrieve.
			}
			else if (depDir == MSPDependencyDirection.Successor && String.IsNullOrWhiteSpace(t.Successors))
			{
				return depDictionary; // No successors, so none to retrieve.
			}

			GetDependencyInfo(t, depDir, mph, ref depDictionary);

			return depDictionary;
		}

		private static void GetDependencyInfo(Task t, MSPDependencyDirection depDir, IMSPIntegratedProjectHelper mph, ref Dictionary<int, Task> depDictionary)
		{
			Microsoft.Office.Interop.MSProject.Tasks depTasks = depDir == MSPDependencyDirection.Predecessor ? t.PredecessorTasks : t.SuccessorTasks;
			if (depTasks.Count > 0)
			{
				foreach (Task depTask in depTasks)
				{
					int depTaskUID = mph.GetTaskUID(depTask);
					// Keys are UIDs from mph, so a task reachable by several paths is stored once,
					// at its first encounter. The recursion depth grows with the length of the
					// chain.
					if (!depDictionary.ContainsKey(depTaskUID))
					{
						depDictionary.Add(depTaskUID, depTask);
						GetDependencyInfo(depTask, depDir, mph, ref depDictionary);
					}
				}
			}
		}

		/// <summary>
		/// Combines an enumerated dependency link type and a string lag value into a single string.
		/// </summary>
		/// <param name="linkType">Enumeration of <c>PjTaskLinkType</c> type.</param>
		/// <param name="lagString">String value representing the lag of a dependency's <c>PjTaskLinkType</c>, in minutes. Leave blank for zero lag.</param>
		public static string CombineDependencyTypeAndLagString(PjTaskLinkType linkType, string lagString)
		{
			string dependencyString = string.Empty;
			// An empty lag string also gets "+", so (pjFinishToStart, "") gives "FS+", and
			// (pjStartToStart, "-3") gives "SS-3". A null lagString throws here.
			if (!lagString.StartsWith("-"))
			{
				lagString = "+" + lagString;
			}
			switch (linkType)
			{
				case PjTaskLinkType.pjFinishToFinish:
					dependencyString = "FF";
					break;
				case PjTaskLinkType.pjFinishToStart:
					dependencyString = "FS";
					break;
				case PjTaskLinkType.pjStartToFinish:
					dependencyString = "SF";
					break;
				case PjTaskLinkType.pjStartToStart:
					dependencyString = "SS";
					break;
				// Any other link type yields only the lag text with no type code.
				default:
					break;
			}
			dependencyString += lagString;

			return dependencyString;
		}
	}
}
