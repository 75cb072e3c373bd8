using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using MSPLibrary;
using MSPApp;
using Microsoft.Office.Interop.MSProject;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Prism.Ioc;
using Application = Microsoft.Office.Interop.MSProject.Application;

namespace MSProjectUtilities
{
    public static class MSPUtilities
    {
		#region MS Project Get and Manipulations Methods
		/// <summary>
		/// This method is used to get the total remaining work of the selected tasks, excluding the summaries.
		/// </summary>
		/// <param name="PrjApplication">The currently open MSP Application.</param>
		public static double GetSelectedTasksRemainingWork(Application PrjApplication)
		{
			double wCost = 0.0;
			if (PrjApplication != null)
			{
				try
				{
					// RemainingWork is divided by the hour constant before summing. Summary tasks
					// are skipped so rolled-up work is not counted twice. A null application or
					// any COM error, such as having no selection, returns 0.
					wCost = (from t in PrjApplication.ActiveSelection.Tasks.ToIList()
							 where t.Summary == false
							 select (double)(t.RemainingWork / MSTimeConversionConstants.MSPDBookConstMinutesInHour)).Sum();
				}
				catch (Exception)
				{
					wCost = 0.0;
				}
			}
			return wCost;
		}

		/// <summary>
		/// This method is used to get the total remaining cost of the selected tasks, excluding the summaries.
		/// </summary>
		/// <param name="PrjApplication">The currently open MSP Application.</param>
		public static decimal GetSelectedTasksRemainingCost(Application PrjApplication)
		{
			decimal wCost = 0.0m;
			if (PrjApplication != null)
			{
				try
				{
					// Summary tasks are skipped so rolled-up cost is not counted twice. A null
					// application or any COM error returns 0.
					wCost = (from t in PrjApplication.ActiveSelection.Tasks.ToIList()
							 where t.Summary == false
							 select (decimal)t.RemainingCost).Sum();
				}
				catch (Exception)
				{
					wCost = 0.0m;
				}
			}
			return wCost;
		}

		/// <summary>
		/// This methods determines if MSP is already open.
		/// </summary>
		public static bool IsMSProjectIsOpen()
		{
			bool bVal;
			try
			{
				// GetObject with a null path attaches to a running instance and throws when none
				// is running. That case ends in the catch below and returns false.
				var app = (Application)Microsoft.VisualBasic.Interaction.GetObject(null, "MSProject.Application");

				if (app.ActiveProject == null) //If no active project, return
					return false;

				// Reading FullName forces a call into the active project, so a project that cannot
				// be accessed throws and is reported as not open.
				_ = app.ActiveProject.FullName;
				bVal = true;
			}
			catch (Exception)
			{
				bVal = false;
			}
			return bVal;
		}

		/// <summary>
		/// This method returns the active project object if MSP is open and an active project has been opened.
		/// </summary>
		public static Project GetActiveProject()
		{
			Project wobj = null;
			if (IsMSProjectIsOpen())
			{
				var app = (Application)Microsoft.VisualBasic.Interaction.GetObject(null, "MSProject.Application");

				wobj = app.ActiveProject;
			}
			return wobj;
		}

		/// <summary>
		/// This method returns the currently open Application object of MSP; or opens a new session if it's not open.
		/// </summary>
		public static Application GetMSPProjectApplication()
		{
			Application wobj = null;
			if (IsMSProjectIsOpen())
			{
				wobj = (Application)Microsoft.VisualBasic.Interaction.GetObject(null, "MSProject.Application");
			}
			else
			{
				// The result is null when Project is neither running with an active project nor
				// able to be started, so callers must check for null.
				wobj = CreateMSProjectApp(); //Create new MSP application object if not already open
			}
			return wobj;
		}

		/// <summary>
		/// This method creates a new Application object for MS Project.
		/// </summary>
		private static Application CreateMSProjectApp()
		{
			try
			{
				// Any failure to create the COM object returns null instead of throwing.
				return (Application)(Microsoft.VisualBasic.Interaction.CreateObject("MSProject.Application", ""));
			}
			catch (Exception)
			{
				return null;
			}
		}

		/// <summary>
		/// This method determines if a given project is currently opened.
		/// </summary>
		/// <param name="prjApp">MS Project Application object.</param>
		/// <param name="PrjFileName">MS Project filename to be tested for being open.</param>
		public static bool ProjectFileIsOpen(Application prjApp, string PrjFileName)
		{
			bool projectIsOpen = false;
			// The Projects collection is 1-based. FullName is compared exactly, including the path
			// and letter case.
			for (int i = 1; i <= prjApp.Projects.Count; ++i)
			{
				if (prjApp.Projects[i].FullName == PrjFileName)
					projectIsOpen = true;
			}
			return projectIsOpen;
		}

		/// <summary>
		/// This method toggles the screen updating and calculation flags of MSP Application.
		/// </summary>
		/// <param name="prjApp">MS Project Application object.</param>
		public static void SetScreenUpdatingAndCalculation(bool on, IMSPApp prjApp)
		{
			// Turning updates on restores SavedCalucationValue. That value must already be saved
			// before this is called with false, or a stale mode is restored.
			prjApp.Application.ScreenUpdating = on;
			if (on)  //Return the calculation mode to whatever it was before
				prjApp.Application.Calculation = prjApp.SavedCalucationValue;
			else
				prjApp.Application.Calculation = PjCalculation.pjManual; //Set the calculation mode to manual for best performance
		}

		/// <summary>
		/// This method obtains the Fields and Field Custom Names currently in use by MSP Project.
		/// </summary>
		/// <param name="Prj">Selected Project.</param>
		/// <param name="fieldType">Field Type to Query</param>
		/// <param name="ResourceField">Set to true for resource fields</param>
		public static List<Tuple<string,string>> GetFieldsAndFieldCustomNames(Project Prj, MSPFieldType fieldType, bool ResourceField)
		{
			List<Tuple<string, string>> returnValues = new List<Tuple<string, string>>();
			// The bound is inclusive, so indexes run from 1 to GetMSPFieldLimit. For Text that
			// produces Text1 through Text30.
			for (int i = 1; i < GetMSPFieldLimit(fieldType) + 1; ++i)
			{
				string fieldName = fieldType.ToString() + i.ToString();
				// Baseline fields are named with the number in the middle, as in "Baseline3
				// Start", rather than with the number appended.
				if (fieldType == MSPFieldType.BaselineStart || fieldType == MSPFieldType.BaselineFinish)
				{
					if (fieldType == MSPFieldType.BaselineFinish)
						fieldName = String.Format("Baseline{0} Finish", i);
					else
						fieldName = String.Format("Baseline{0} Start", i);
				}
				// A custom name equal to the field name, ignoring case, is reported as an empty
				// string.
				string fieldCustomName = (Prj.GetApplication().GetFieldCustomName(fieldName).ToLower() == fieldName.ToLower()) ? string.Empty : Prj.GetApplication().GetFieldCustomName(fieldName);
				var tempReturnVal = new Tuple<string, string>(fieldName, fieldCustomName);
				returnValues.Add(tempReturnVal);
			}
			return returnValues;
		}

		public static List<IDisplayableMSPField> GetMSPFields(Project Prj, MSPFieldType fieldType, bool ResourceField = false)
		{
			List<IDisplayableMSPField> returnValues = new List<IDisplayableMSPField>();
			for (int i = 1; i < GetMSPFieldLimit(fieldType) + 1; ++i)
			{
				string fieldName = fieldType.ToString() + i.ToString();
				if (fieldType == MSPFieldType.BaselineStart || fieldType == MSPFieldType.BaselineFinish)
				{
					if (fieldType == MSPFieldType.BaselineFinish)
						fieldName = String.Format("Baseline{0} Finish", i);
					else
						fieldName = String.Format("Baseline{0} Start", i);
				}
                // Outline code fields are spelled with a space, as in "Outline Code4". Every field
                // is looked up as a task field.
                if (fieldType == MSPFieldType.OutlineCode)
                    fieldName = String.Format("Outline Code{0}", i);
                IDisplayableMSPField fieldData = (Prj.GetMSPField(Prj.GetApplication().FieldNameToFieldConstant(fieldName,
                    PjFieldType.pjTask)));
				returnValues.Add(fieldData);
			}
			return returnValues;
		}

		/// <summary>
		/// This method returns maximum number of allowed fields for any field type.
		/// </summary>
		/// <param name="fieldType">MSP Field Type.</param>
		public static int GetMSPFieldLimit(MSPFieldType fieldType)
		{
			// Text allows 30 fields, Number and Flag allow 20 each, and every other type allows
			// 10. The field loops above depend on these counts.
			switch (fieldType)
			{
				case MSPFieldType.Text:
					return 30;
				case MSPFieldType.Number:
					return 20;
				case MSPFieldType.Flag:
					return 20;
				default:
					return 10;
			}
		}

        public static int GetDrivingSlack(TaskDependency Depencency)
        {
            int ds = 0;
            if (Depencency != null)
            {
                // The successor's calendar governs both the lag arithmetic and the slack
                // difference. It may be null when the task has no project, and GetDepEarliestDate
                // then returns the date unchanged.
                Calendar cal = MSPUtilities.GetTaskCalendar(Depencency.To);
                DateTime baseDate = Depencency.From.Finish;
                DateTime successorDate = Depencency.To.Start;
                int lag;
                // For a percent lag, Lag holds a percentage of the predecessor's duration, not
                // minutes. A Lag of 50 on a predecessor Duration of 480 gives 50 / 100 * 480 = 240
                // minutes, and the cast truncates any fraction.
                if (Depencency.LagType == PjFormatUnit.pjMinutePercent)  //Lag entered as a percentage of the predecessor's duration
                {
                    lag = (int)(double)(Depencency.Lag / 100d * Depencency.From.Duration);
                }
                else
                {
                    lag = Depencency.Lag;
                }
                // A link type outside these four keeps the defaults set above: predecessor Finish
                // against successor Start, with no lag applied.
                switch (Depencency.Type)
                {
                    case PjTaskLinkType.pjFinishToFinish:
                        {
                            baseDate = GetDepEarliestDate(Depencency.From.Finish, lag, cal, MSPUtilities.IsDependencyLagTypeElapsed(Depencency.LagType));
                            successorDate = Depencency.To.Finish;
                            break;
                        }
                    case PjTaskLinkType.pjFinishToStart:
                        {
                            baseDate = GetDepEarliestDate(Depencency.From.Finish, lag, cal, MSPUtilities.IsDependencyLagTypeElapsed(Depencency.LagType));
                            successorDate = Depencency.To.Start;
                            break;
                        }
                    case PjTaskLinkType.pjStartToFinish:
                        {
                            baseDate = GetDepEarliestDate(Depencency.From.Start, lag, cal, MSPUtilities.IsDependencyLagTypeElapsed(Depencency.LagType));
                            successorDate = Depencency.To.Finish;
                            break;
                        }
                    case PjTaskLinkType.pjStartToStart:
                        {
                            baseDate = GetDepEarliestDate(Depencency.From.Start, lag, cal, MSPUtilities.IsDependencyLagTypeElapsed(Depencency.LagType));
                            successorDate = Depencency.To.Start;
                            break;
                        }
                }
                // Slack is measured in minutes on the successor's calendar. It is positive when
                // the successor starts or finishes after the lagged predecessor date and negative
                // when before. DateDifference always receives the earlier date first, and the sign
                // is applied here.
                if (baseDate < successorDate)
                    ds = (int)Depencency.GetApplication().DateDifference(baseDate, successorDate, cal);
                else
                    ds = -(int)Depencency.GetApplication().DateDifference(successorDate, baseDate, cal);
            }

            return ds;
        }

        private static DateTime GetDepEarliestDate(DateTime baseDate, int lagMinutes, Calendar cal, bool elapsedMinutes = false)
        {
            DateTime ds = baseDate;
            // Dates at MinValue or MaxValue, or a null calendar, pass through unchanged, so no lag
            // is applied in those cases.
            if (baseDate != DateTime.MinValue && baseDate != DateTime.MaxValue && cal != null)
            {
                // Elapsed lag is wall-clock time and ignores the calendar. Working lag goes
                // through DateAdd or DateSubtract, so nonworking time is skipped.
                if (elapsedMinutes)
                    ds = baseDate.AddMinutes((double)lagMinutes);
                else
                {
                    var app = cal.GetApplication();
                    // A negative lag is a lead: the absolute value is subtracted in working time.
                    // A lag of -120 moves the date back 120 working minutes.
                    if (lagMinutes >= 0)
                        ds = app.DateAdd(baseDate, lagMinutes, cal);
                    else
                        ds = app.DateSubtract(baseDate, (Math.Abs(lagMinutes)), cal);
                }
            }
            return ds;
        }

        private static DateTime GetToFinishEarliestStart(DateTime baseDate, int lagMinutes, Calendar cal, int successorDuration, bool elapsedMinutes = false)
        {
            DateTime ds = baseDate;
            if (baseDate != DateTime.MinValue && baseDate != DateTime.MaxValue && cal != null)
            {
                var app = cal.GetApplication();
                if (elapsedMinutes)
                {
                    ds = baseDate.AddMinutes((double)lagMinutes);
                    app.DateSubtract(ds, successorDuration, cal);
                }
                else
                {
                    if (lagMinutes >= 0)
                        ds = app.DateAdd(baseDate, lagMinutes, cal);
                    else
                        ds = app.DateSubtract(baseDate, (Math.Abs(lagMinutes)), cal);
                    app.DateSubtract(ds, successorDuration, cal);
                }
            }
            return ds;
        }

        public static bool IsDependencyLagTypeElapsed(PjFormatUnit lagType)
        {
            string wString = lagType.ToString();
            // This relies on the enum member names, so every PjFormatUnit whose name contains
            // "Elapsed" counts as elapsed. Renaming or wrapping the enum would change the result.
            if (wString.Contains("Elapsed"))
                return true;
            else
                return false;
        }


        public static Calendar GetTaskCalendar(Task PrjTask)
        {
            Calendar wCal = null;
            if (PrjTask != null)
            {
                Project p = PrjTask.ProjectObject();
                if (p != null)
                {
                    // "None" means the task has no calendar of its own. A task calendar whose name
                    // is not among the project's base calendars also falls back to the project
                    // calendar.
                    if (PrjTask.Calendar != "None")
                    {
                        if (IsCalendarValid(p, PrjTask.Calendar))
                            wCal = PrjTask.CalendarObject;
                        else
                            wCal = p.Calendar;
                    }
                    else
                        wCal = p.Calendar;
                }
            }
            return wCal;
        }

        public static bool IsCalendarValid(Project prj, string calName)
        {
            bool isValid = false;
            try
            {
                foreach (Calendar cal in prj.BaseCalendars)
                {
                    if (cal.Name == calName)
                    {
                        isValid = true;
                        break;
                    }
                }
            }
            catch (Exception)
            {
                isValid = false;
            }
            return isValid;
        }

        /// <summary>
        /// This method converts a duration in minutes into its corresponding duration in the unit type specified.
        /// </summary>
        /// <param name="TotalMinutes">Total duration in minutes.</param>
        /// <param name="DurType">The duration unit in which the duration should be converted into.</param>
        /// <param name="Pj">The MSP project to which the project belongs.</param>
        /// <param name="ElapsedDuration">(Assuming DurType is either minutes or hours) Boolean to indicate if the duration is elapsed days or actual work.</param>
        public static double ConvertMinutesToPrjDuration(int TotalMinutes, MSPDurationType DurType, Project Pj, bool ElapsedDuration = false)
        {
            switch (DurType)
            {
                case MSPDurationType.Minutes:
                    return TotalMinutes;
                case MSPDurationType.Hours:
                    return TotalMinutes / MSTimeConversionConstants.MSPDBookConstMinutesInHour;
                case MSPDurationType.Days:
                    {
                        // Working durations use the project's own HoursPerDay, HoursPerWeek and
                        // DaysPerMonth, so the same minute count gives different results in
                        // different projects.
                        if (!ElapsedDuration)
                            return TotalMinutes / ((double)MSTimeConversionConstants.MSPDBookConstMinutesInHour * Pj.HoursPerDay);
                        else
                            return TotalMinutes / 1440d;
                    }
                case MSPDurationType.Weeks:
                    {
                        if (!ElapsedDuration)
                            return TotalMinutes / ((double)MSTimeConversionConstants.MSPDBookConstMinutesInHour * Pj.HoursPerWeek);
                        else
                            return TotalMinutes / 10080d;
                    }
                case MSPDurationType.Months:
                    {
                        if (!ElapsedDuration)
                            return TotalMinutes / ((double)MSTimeConversionConstants.MSPDBookConstMinutesInHour * Pj.HoursPerDay * (double)Pj.DaysPerMonth);
                        else
                            return TotalMinutes / 43200d;
                    }
                case MSPDurationType.Years:
                    {
                        if (!ElapsedDuration)
                            return TotalMinutes / ((double)MSTimeConversionConstants.MSPDBookConstMinutesInHour * Pj.HoursPerDay * (double)Pj.DaysPerMonth * (double)12);
                        else
                            return TotalMinutes / 525600d;
                    }
                // Unit types not listed here return the minute count unchanged.
                default:
                    return TotalMinutes;
            }
        }

        /// <summary>
        /// This method converts a duration in minutes into its corresponding duration in the unit type specified.
        /// </summary>
        /// <param name="TotalMinutes">Total duration in minutes.</param>
        /// <param name="DurType">The duration unit in which the duration should be converted into.</param>
        /// <param name="Pj">The MSP project to which the project belongs.</param>
        /// <param name="ElapsedDuration">(Assuming DurType is either minutes or hours) Boolean to indicate if the duration is elapsed days or actual work.</param>
        public static double ConvertMinutesToPrjDuration(int TotalMinutes, PjUnit DurType, Project Pj, bool ElapsedDuration = false)
        {
            switch (DurType)
            {
                case PjUnit.pjMinute:
                    return TotalMinutes;
                case PjUnit.pjHour:
                    return TotalMinutes / MSTimeConversionConstants.MSPDBookConstMinutesInHour;
                case PjUnit.pjDay:
                    {
                        if (!ElapsedDuration)
                            return TotalMinutes / ((double)MSTimeConversionConstants.MSPDBookConstMinutesInHour * Pj.HoursPerDay);
                        else
                            return TotalMinutes / 1440d;
                    }
                case PjUnit.pjWeek:
                    {
                        if (!ElapsedDuration)
                            return TotalMinutes / ((double)MSTimeConversionConstants.MSPDBookConstMinutesInHour * Pj.HoursPerWeek);
                        else
                            return TotalMinutes / 10080d;
                    }
                case PjUnit.pjMonthUnit:
                    {
                        if (!ElapsedDuration)
                            return TotalMinutes / ((double)MSTimeConversionConstants.MSPDBookConstMinutesInHour * Pj.HoursPerDay * Pj.DaysPerMonth);
                        else
                            return TotalMinutes / 43200d;
                    }
                default:
                    return TotalMinutes;
            }
        }

        /// <summary>
        /// This method converts a duration from a given unit type into its corresponding duration in minutes.
        /// </summary>
        /// <param name="TotalDuration">Total duration to be converted.</param>
        /// <param name="DurType">The duration unit in which the duration should be converted from.</param>
        /// <param name="Pj">The MSP project to which the project belongs.</param>
        /// <param name="ElapsedDuration">(Assuming DurType is either minutes or hours) Boolean to indicate if the duration is elapsed days or actual work.</param>
        public static int ConvertPrjDurationToMinutes(double TotalDuration, MSPDurationType DurType, Project Pj, bool ElapsedDuration = false)
        {
            switch (DurType)
            {
                case MSPDurationType.Minutes:
                    return (int)TotalDuration;
                case MSPDurationType.Hours:
                    return (int)(TotalDuration * (double)MSTimeConversionConstants.MSPDBookConstMinutesInHour);
                case MSPDurationType.Days:
                    {
                        // The result is truncated toward zero when cast to int. Very large
                        // durations can overflow the int range.
                        if (!ElapsedDuration)
                            return (int)(TotalDuration * ((double)MSTimeConversionConstants.MSPDBookConstMinutesInHour * Pj.HoursPerDay));
                        else
                            return (int)(TotalDuration * 1440d);
                    }
                case MSPDurationType.Weeks:
                    {
                        if (!ElapsedDuration)
                            return (int)(TotalDuration * ((double)MSTimeConversionConstants.MSPDBookConstMinutesInHour * Pj.HoursPerWeek));
                        else
                            return (int)(TotalDuration * 10080d);
                    }
                case MSPDurationType.Months:
                    {
                        if (!ElapsedDuration)
                            return (int)(TotalDuration * ((double)MSTimeConversionConstants.MSPDBookConstMinutesInHour * Pj.HoursPerDay * Pj.DaysPerMonth));
                        else
                            return (int)(TotalDuration * 43200d);
                    }
                case MSPDurationType.Years:
                    {
                        if (!ElapsedDuration)
                            return (int)(TotalDuration * ((double)MSTimeConversionConstants.MSPDBookConstMinutesInHour * Pj.HoursPerDay * Pj.DaysPerMonth * 12d));
                        else
                            return (int)(TotalDuration * 525600d);
                    }
                default:
                    return (int)TotalDuration;
            }
        }

        /// <summary>
        /// This method converts a duration from a given unit type into its corresponding duration in minutes.
        /// </summary>
        /// <param name="TotalDuration">Total duration to be converted.</param>
        /// <param name="DurType">The duration unit in which the duration should be converted from.</param>
        /// <param name="Pj">The MSP project to which the project belongs.</param>
        /// <param name="ElapsedDuration">(Assuming DurType is either minutes or hours) Boolean to indicate if the duration is elapsed days or actual work.</param>
        public static int ConvertPrjDurationToMinutes(double TotalDuration, PjUnit DurType, Project Pj, bool ElapsedDuration = false)
        {
            switch (DurType)
            {
                case PjUnit.pjMinute:
                    return (int)TotalDuration;
                case PjUnit.pjHour:
                    return (int)(TotalDuration * (double)MSTimeConversionConstants.MSPDBookConstMinutesInHour);
                case PjUnit.pjDay:
                    {
                        if (!ElapsedDuration)
                            return (int)(TotalDuration * ((double)MSTimeConversionConstants.MSPDBookConstMinutesInHour * Pj.HoursPerDay));
                        else
                            return (int)(TotalDuration * 1440d);
                    }
                case PjUnit.pjWeek:
                    {
                        if (!ElapsedDuration)
                            return (int)(TotalDuration * ((double)MSTimeConversionConstants.MSPDBookConstMinutesInHour * Pj.HoursPerWeek));
                        else
                            return (int)(TotalDuration * 10080d);
                    }
                case PjUnit.pjMonthUnit:
                    {
                        if (!ElapsedDuration)
                            return (int)(TotalDuration * ((double)MSTimeConversionConstants.MSPDBookConstMinutesInHour * Pj.HoursPerDay * Pj.DaysPerMonth));
                        else
                            return (int)(TotalDuration * 43200d);
                    }
                default:
                    return (int)TotalDuration;
            }
        }

        /// <summary>
        /// This method performs a Show All operation on the currently active project based on the current view: resource or task.
        /// </summary>
        /// <param name="Prj">The project on which the method should be applied.</param>
        /// <param name="ClearGroupView">Optionally clears the group view after the operation.</param>
        public static void ShowAll(Project Prj, bool ClearGroupView = false, bool DisplayMessages = true)
        {
            if (Prj != null)
            {
                Application app = Prj.GetApplication();
                app.WindowActivate(Type.Missing, Type.Missing, true);
                // The Unique ID of the current selection is captured before the view is reset, so
                // the same row can be found again afterward. A value of 0 means nothing was
                // captured and no search is made.
                int currentId = MSPUtilities.GetCurrentlySelectedUID(Prj);
                app.OptionsViewEx(
                    Type.Missing,
                    Type.Missing,
                    Type.Missing,
                    Type.Missing,
                    Type.Missing,
                    Type.Missing,
                    Type.Missing,
                    Type.Missing,
                    Type.Missing,
                    Type.Missing,
                    Type.Missing,
                    Type.Missing,
                    true,
                    true,
                    Type.Missing,
                    Type.Missing,
                    Type.Missing,
                    Type.Missing,
                    Type.Missing,
                    Type.Missing, 
                    Type.Missing,
                    Type.Missing,
                    Type.Missing);
                MSPUtilities.RunShowAll(Prj, ClearGroupView, DisplayMessages);
                if (Prj.Subprojects.Count > 0)
                {
                    // Subprojects are processed without messages, so the user is asked about
                    // clearing the group at most once.
                    foreach (Subproject sb in Prj.Subprojects)
                        MSPUtilities.RunShowAll(sb.SourceProject, ClearGroupView, false);
                }
                try
                {
                    if (currentId != 0)
                        app.Find("Unique ID", "Equals", currentId, Type.Missing,
							Type.Missing, Type.Missing, Type.Missing);
                }
                catch (Exception)
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// This method determines if a given view is a task view or a resource view.
        /// </summary>
        /// <param name="ViewName">View Name.</param>
        /// <param name="Prj">Project object.</param>
        public static bool IsViewATaskView(string ViewName, Project Prj)
        {
            bool isTaskView = false;
            foreach (var vName in Prj.TaskViewList)
            {
                if (vName.ToString() == ViewName)
                {
                    isTaskView = true;
                    break;
                }
            }
            return isTaskView;
        }

        /// <summary>
        /// This method gets the Unique ID of the currently selected MS Project task or resource.
        /// </summary>
        /// <param name="Prj">Selected Project.</param>
        public static int GetCurrentlySelectedUID(Project Prj)
        {
            int currentId = 0;
            if (Prj != null)
            {
                var prjApp = Prj.GetApplication();
                // The task-view test uses the application's active project, while the resource
                // test uses Prj's own view. Any other view, an empty selection or a COM error
                // returns 0.
                if (MSPUtilities.IsViewATaskView(prjApp.ActiveProject.CurrentView, prjApp.ActiveProject))
                {
                    try
                    {
                        currentId = prjApp.ActiveSelection.Tasks.get_Item(1).UniqueID;
                    }
                    catch (Exception)
                    {
                        currentId = 0;
                    }
                }
                else if (Prj.CurrentView == "Resource Sheet")
                {
                    try
                    {
                        currentId = prjApp.ActiveSelection.Resources[1].UniqueID;
                    }
                    catch (Exception)
                    {
                        currentId = 0;
                    }
                }
            }
            return currentId;
        }

		/// <summary>
		/// This method will get the currently selected task from the active document.
		/// </summary>
		/// <returns>Task object representing the currently selected task in the active document. If no tasks are selected (eg. empty grid) this method will return null</returns>
		public static Task GetCurrentlySelectedTask()
		{
			var msprojectApp = GetMSPProjectApplication();
			Task task = null;
			if (msprojectApp.ActiveSelection != null)
			{
				try
				{
					// The selection is 1-based, so this takes the first selected task. An empty
					// grid throws here, and null is returned.
					task = msprojectApp.ActiveSelection.Tasks.get_Item(1);
				}
				catch (Exception)
				{
					//Ignore exception here and just return an empty task
				}
			}
			return task;
		}

		/// <summary>
		/// This method performs the Show All operation on the given project.
		/// </summary>
		/// <param name="prj">Project Object to be operated on.</param>
		/// <param name="clearGroup">True to clear group.</param>
		/// <param name="displayMessages">Show messages</param>
		public static void RunShowAll(Project prj, bool clearGroup, bool displayMessages = true)
        {
            if (prj != null)
            {
                string viewName;
                var app = prj.GetApplication();
                if (MSPUtilities.IsViewATaskView(app.ActiveProject.CurrentView, app.ActiveProject))
                {
                    app.SummaryTasksShow(true);
                    // The seventh Sort argument, Renumber, is false, so sorting by ID leaves task
                    // IDs unchanged.
                    app.Sort("ID", true, Type.Missing, Type.Missing, Type.Missing, Type.Missing, false, Type.Missing);
                    app.OutlineShowAllTasks();
                    viewName = "All Tasks";
                }
                else
                {
                    viewName = "All Resources";
                }
                // Clearing the group happens only when a group is applied. With messages enabled
                // the user must confirm; otherwise the group is cleared silently.
                if (clearGroup && prj.CurrentGroup != "No Group")
                {
                    if (displayMessages)
                    {
                        if (System.Windows.Forms.MessageBox.Show("Do you want to clear the group view?", "Clear Group?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                            app.GroupApply("No Group");
                    }
                    else
                    {
                        app.GroupApply("No Group");
                    }
                }
                // The sort, summary display and outline expansion are repeated after the filter
                // and group are changed. This leaves the final view sorted by ID and fully
                // expanded whichever branch ran above.
                app.FilterApply(viewName);
                app.Sort("ID", true, Type.Missing, Type.Missing, Type.Missing, Type.Missing, false, Type.Missing);
                app.SummaryTasksShow(true);
                app.OutlineShowAllTasks();
            }
        }
        /// <summary>
        /// This methods applies a filter with the given list of Task objects.
        /// </summary>
        /// <param name="PrjTasks">Tasks to be filtered.</param>
        /// <param name="showSummaries">True to show summary tasks; false otherwise.</param>
        public static void FilterForTaskList(IEnumerable<Task> PrjTasks, bool showSummaries = true, Multi_Project.IIntegratedProjectHelper iph = null)
        {
            List<string> uids;
            // An empty sequence leaves the view untouched. All tasks are assumed to come from the
            // same Application as the first one.
            if (PrjTasks.Any())
            {
                uids = new List<string>();
                Application app = PrjTasks.FirstOrDefault().GetApplication();
                // With no helper passed in, one is resolved from the Prism container. Its
                // subproject list is filled from the active project before any Unique ID is taken
                // from it.
                if (iph == null)
                {
                    iph = ContainerLocator.Container.Resolve<MSProjectUtilities.Multi_Project.IIntegratedProjectHelper>();
                    if (app.ActiveProject.Subprojects.Count > 0)
                        iph.GetMSPSubProjectList(app.ActiveProject);
                }

                PrjTasks.ToList().ForEach(t => uids.Add(iph.GetTaskUID(t).ToString()));
                ApplyTaskFilter(app, uids, showSummaries);
            }
        }

        public static void AddTasksToCurrentView(IEnumerable<Task> PrjTasks, bool showSummaries = true, Multi_Project.IIntegratedProjectHelper iph = null)
        {
            if (PrjTasks.Any())
            {
                List<string> uids = new List<string>();
                Application app = PrjTasks.FirstOrDefault().GetApplication();
                // SelectAll must run before ActiveSelection is read. The Unique IDs of every row
                // now shown are kept, and the given tasks are added to them, so the refiltered
                // view extends the current one rather than replacing it.
                app.SelectAll();
                if (iph == null)
                {
                    iph = ContainerLocator.Container.Resolve<MSProjectUtilities.Multi_Project.IIntegratedProjectHelper>();
                    if (app.ActiveProject.Subprojects.Count > 0)
                        iph.GetMSPSubProjectList(app.ActiveProject);
                }

                foreach (Task t in app.ActiveSelection.Tasks)
                    uids.Add(iph.GetTaskUID(t).ToString());
                foreach (Task t in PrjTasks)
                    uids.Add(iph.GetTaskUID(t).ToString());

                ApplyTaskFilter(app, uids, showSummaries);
            }
        }

        private static void ApplyTaskFilter(Application prjApp, List<string> uids, bool showSummaries)
        {
            // The filter is reset, summaries are shown and the outline is expanded before the
            // autofilter runs, so every task row is a candidate. The summary setting asked for is
            // applied only afterward.
            prjApp.FilterApply("All Tasks");
            prjApp.SummaryTasksShow(true);
            prjApp.OutlineShowAllTasks();
            // The Unique IDs are joined with tab characters (char 9) to form the value list for
            // the In autofilter. For example, {"12", "40"} becomes "12\t40".
            prjApp.SetAutoFilter("Unique ID", PjAutoFilterType.pjAutoFilterIn, Type.Missing, string.Join(((char)9).ToString(), uids.ToArray()));
            prjApp.SummaryTasksShow(showSummaries);
        }



        /// <summary>
        /// This method returns the sum total hours defined for the given weekday (applicable to the user's locale, therefore a 5's week in the US can return 8).
        /// </summary>
        /// <param name="CalWeekDay">WeekDay object defined for a given calendar and day of the week.</param>
        public static double GetWeekDayWorkHours(WeekDay CalWeekDay)
        {
            double calDayHours = 0;
            {
                // All five shifts are summed whatever the day's working flag is. Unused shifts add
                // 0.
                calDayHours += MSPUtilities.GetShiftWorkHours(CalWeekDay.Shift1);
                calDayHours += MSPUtilities.GetShiftWorkHours(CalWeekDay.Shift2);
                calDayHours += MSPUtilities.GetShiftWorkHours(CalWeekDay.Shift3);
                calDayHours += MSPUtilities.GetShiftWorkHours(CalWeekDay.Shift4);
                calDayHours += MSPUtilities.GetShiftWorkHours(CalWeekDay.Shift5);
            }
            return calDayHours;
        }

		/// <summary>
		/// This method returns the sum total hours defined for the given exception day (applicable to the user's locale, therefore a 5's week in the US can return 8).
		/// </summary>
		/// <param name="DT">Date to be queried.</param>
		/// <param name="Cal">Calendar in which the date is looked up.</param>
		public static double GetCalendarExceptionDateWorkHours(DateTime DT, Calendar Cal)
		{
			double calDayHours = 0F;
			// A nonworking date contributes 0 hours. On a working date, the hours of all five
			// shifts are summed.
			if (Cal.Period(DT).Working)
			{
				calDayHours += GetShiftWorkHours(Cal.Period(DT).Shift1);
				calDayHours += GetShiftWorkHours(Cal.Period(DT).Shift2);
				calDayHours += GetShiftWorkHours(Cal.Period(DT).Shift3);
				calDayHours += GetShiftWorkHours(Cal.Period(DT).Shift4);
				calDayHours += GetShiftWorkHours(Cal.Period(DT).Shift5);
			}
			return calDayHours;
		}

		/// <summary>
		/// This method determines the total work hours for a given shift.
		/// </summary>
		/// <param name="WorkDayShift">WorkDay object to be queried.</param>
		public static double GetShiftWorkHours(Shift WorkDayShift)
        {
            // "0" marks an unused shift. A start or finish of "12:00 AM" is counted as a full
            // 24-hour day. Both comparisons depend on the locale's time string format.
            if (WorkDayShift.Start.ToString() != "0" && WorkDayShift.Finish.ToString() != "0")
            {
                DateTime shiftStart;
                DateTime shiftFinish;
                if (WorkDayShift.Start.ToString() != "12:00 AM" && WorkDayShift.Finish.ToString() != "12:00 AM")
                {
                    // DateTime.Parse uses the current culture, so the shift strings must be in a
                    // format it accepts.
                    shiftStart = DateTime.Parse(WorkDayShift.Start.ToString());
                    shiftFinish = DateTime.Parse(WorkDayShift.Finish.ToString());
                    TimeSpan difference = shiftFinish.Subtract(shiftStart);
                    // The difference is returned in hours with its fraction, so 8:00 to 12:30
                    // gives 4.5.
                    return difference.TotalHours;
                }
                else
                    return 24;
            }
            else
                return 0;
        }

        /// <summary>
        /// This method obtains the Custom Properties currently set for MSP Project.
        /// </summary>
        /// <param name="Prj">MSP Project.</param>
        public static List<string> GetProjectCustomProperties(Project Prj)
        {
            List<string> propList = new List<string>();
            if (Prj != null)
            {
                // The collection is late bound through dynamic, and only each property's Name is
                // read.
                foreach (dynamic customProp in Prj.CustomDocumentProperties)
                {
                    propList.Add(customProp.Name);
                }
            }
            return propList;
        }

        public static string GetCustomDocumentProperty(Project Prj, string Prop)
        { 
            var customProp = (object)Prj.CustomDocumentProperties;
            // Item and Value are read through reflection on the COM DocumentProperties object. A
            // property name that does not exist makes the Item call throw.
            object item = customProp.GetType().InvokeMember("Item", System.Reflection.BindingFlags.GetProperty, null, customProp, new object[] { Prop });
            return item.GetType().InvokeMember("Value", System.Reflection.BindingFlags.GetProperty, null, item, new object[] { }).ToString();
        }

        public static bool IsTaskReadable(Task t)
        {
            if (t != null)
            {
                try
                {
                    // Reading UniqueID probes whether the COM task can still be accessed. A task
                    // that cannot be read throws and is reported as false.
                    int i = t.UniqueID;
                    return true;

                }
                catch (Exception)
                {
                    return false;
                }
            }
            else
                return false;
        }

        public static int GetDependencyIDInt(string dependencyString)
        {
            int id;
            // A string that is not a plain number yields its first run of digits, so "12FS+2d"
            // gives 12. A string with no digits throws FormatException.
            if (int.TryParse(dependencyString, out id))
                return id;
            else
            {
                id = int.Parse(Regex.Match(dependencyString, @"\d+").Value);
                return id;
            }
        }

        public static bool AreDependenciesTheSame(TaskDependency tDep1, TaskDependency tDep2)
        {
            bool areDepsTheSame = true;
            // Two dependencies count as the same when their lag, link type and both end tasks'
            // name, dates, duration, constraint and project name without extension all match.
            // Object identity is not compared, so links read from separate objects can still
            // compare equal.
            if (tDep1.Lag != tDep2.Lag || tDep1.LagType != tDep2.LagType || tDep1.Type != tDep2.Type || tDep1.From.Name != tDep2.From.Name ||
                tDep1.From.Start != tDep2.From.Start || tDep1.From.Finish != tDep2.From.Finish || tDep1.From.Duration != tDep2.From.Duration ||
                tDep1.From.ConstraintType != tDep2.From.ConstraintType || tDep1.From.ConstraintDate != tDep2.From.ConstraintDate || tDep1.From.ProjectWithoutExtension() != tDep2.From.ProjectWithoutExtension() ||
                tDep1.To.Name != tDep2.To.Name || tDep1.To.Start != tDep2.To.Start || tDep1.To.Finish != tDep2.To.Finish || tDep1.To.Duration != tDep2.To.Duration ||
                tDep1.To.ConstraintType != tDep2.To.ConstraintType || tDep1.To.ConstraintDate != tDep2.To.ConstraintDate || tDep1.To.ProjectWithoutExtension() != tDep2.To.ProjectWithoutExtension())
                areDepsTheSame = false;
            return areDepsTheSame;
        }
        #endregion
    }
}
