/*
 * Extension methods on the MS Project interop Application that resolve field names and custom
 * display names, report server connection and inactive-task support, repaint view panes, turn the
 * application's default date format into a .NET format string, read the task selection, open
 * project files, and reach the active view. Many members forward to helper types such as
 * MSPFieldHelper, MSPField, MSPProjectUtilities, MSPViewUtilities and MSPAssignmentUtilities,
 * adding only null checks or exception handling around them. Several methods catch every exception
 * and return a fallback (the input name, false or null), so callers must check for those values
 * instead of expecting a throw. OpenProjectFile opens a file and then finds it again through
 * GetOpenProjectFile by full name, and GetFieldCustomName resolves its field through
 * FieldNameToFieldConstant2. No state is kept between calls; each one reads the live Application.
 */
using Microsoft.Office.Interop.MSProject;
using Exception = System.Exception;
using MSProjectUtilities.Fields;
using System;
using System.Globalization;
using System.Linq;

namespace MSProjectUtilities
{
    /// <summary>
    /// The extensions are stateless. Each call reads the Application at that moment, so results
    /// follow whatever project, window and selection are active when it runs.
    /// </summary>
    public static class MSPApplicationExtension
    {
        /// <summary>
        /// Gets a task field's display name in two steps: the base name becomes a corrected field
        /// constant, then CustomFieldGetName asks for the alias. For example, "Text1" renamed to
        /// "Owner" returns "Owner", while an unrenamed "Text1" has an empty alias and returns
        /// "Text1". The field type is fixed to pjTask, so the name is looked up among task fields
        /// only.
        /// </summary>
        public static string GetFieldCustomName(this Application PrjApp, string FieldBaseName)
        {
            try
            {
                PjField fld = 0;
                fld = MSPApplicationExtension.FieldNameToFieldConstant2(PrjApp, FieldBaseName, PjFieldType.pjTask);
                // The cast reinterprets the field constant's numeric value as a PjCustomField. Any
                // exception here goes to the catch below, which returns the base name.
                string str = PrjApp.CustomFieldGetName((PjCustomField)fld);
                // A field with no alias gives empty or blank text, which is treated as "no custom
                // name".
                if (string.IsNullOrWhiteSpace(str))
                {
                    return FieldBaseName;
                }
                return str;
            }
            catch (Exception)
            {
                // Failures in the name lookup and in the alias query both give back the input
                // unchanged, so a caller cannot tell a failure apart from a field that simply has
                // no alias.
                return FieldBaseName;
            }
        }
        /// <summary>
        /// Returns true if MS Project is currently connected to Project Server.
        /// </summary>
        /// <param name="prjApp">An instance of the MS Project UI Application (Microsoft.Office.Interop.MSProject.Application).</param>
        /// <returns>true if MS Project is currently connected to Project Server. Otherwise, false.</returns>
        public static bool IsConnectedToProjectServer(this Microsoft.Office.Interop.MSProject.Application prjApp)
        {
            bool result = false;

            // A null application or null Profiles collection yields false rather than an
            // exception.
            if (prjApp != null && prjApp.Profiles != null)
            {
                // When an active profile exists, its type alone decides the result. The default
                // profile is consulted only when there is no active profile, so an active local
                // profile with a server default still yields false.
                if (prjApp.Profiles.ActiveProfile != null)
                {
                    if (prjApp.Profiles.ActiveProfile.Type == PjProfileType.pjServerProfile)
                    {
                        result = true;
                    }
                }
                else if (prjApp.Profiles.DefaultProfile != null && prjApp.Profiles.DefaultProfile.Type == PjProfileType.pjServerProfile)
                {
                    result = true;
                }
            }

            return result;
        }

        /// <summary>
        /// Checks if the current version of MS Project supports inactive tasks or not.
        /// </summary>
        /// <param name="prjApp">An instance of the MS Project UI Application (Microsoft.Office.Interop.MSProject.Application</param>
        /// <returns>true if the current version of MS Project supports inactive tasks. Otherwise, false.</returns>
        /// <remarks>If this method returns false, all references to inactive tasks will throw execptions.</remarks>
        public static bool SupportsInactiveTasks(this Microsoft.Office.Interop.MSProject.Application prjApp)
        {
            try
            {
                // The probe reads Active on the project summary task, which exists even when the
                // project has no tasks. Any exception at all is read as "not supported", whatever its cause.
                bool test = prjApp.Application.ActiveProject.ProjectSummaryTask.Active;
                // The value read into test is discarded; only whether the read succeeded matters.
                // With no active project the ActiveProject access fails as well, which also
                // reports false.
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Redraws the bottom pane on the active MS Project UI window
        /// </summary>
        /// <param name="prjApp">An instance of the MS Project UI Application (Microsoft.Office.Interop.MSProject.Application)</param>
        public static void RepaintLowerPane(this Application prjApp)
        {
            // Re-applies the view already shown in the bottom pane under its own name, which makes
            // the pane redraw. The omitted arguments take their defaults, and the last argument
            // picks the pane: 1 here and 0 in RepaintUpperPane. ActiveWindow and BottomPane are
            // dereferenced without checks, so a window must be active and have a bottom pane with
            // a view.
            prjApp.ViewApplyEx(prjApp.ActiveWindow.BottomPane.View().Name, Type.Missing, Type.Missing, 1);
        }

        /// <summary>
        /// Redraws the upper pane on the active MS Project UI window.
        /// </summary>
        /// <param name="prjApp">An instance of the MS Project UI Application (Microsoft.Office.Interop.MSProject.Application)</param>
        public static void RepaintUpperPane(this Application prjApp)
        {

            // Same approach as RepaintLowerPane, but applied to the top pane's current view with
            // pane argument 0.
            prjApp.ViewApplyEx(prjApp.ActiveWindow.TopPane.View().Name, Type.Missing, Type.Missing, 0);
        }

        /// <summary>
        /// Returns a string date format.
        /// </summary>
        /// <param name="prjApp">An instance of the MS Project UI Application (Microsoft.Office.Interop.MSProject.Application)</param>
        /// <returns>Returns a string date format.</returns>
        public static string GetDateFormatString(this Application prjApp)
        {
            // Each case reorders day, month and year to follow the current culture's short date
            // pattern. A pattern starting with "M" keeps month first, one starting with "d" puts
            // the day first, and any other pattern goes year first. The 12-hour "hh … tt" form is
            // chosen when ShortTimePattern contains "tt"; otherwise the 24-hour "HH" form is used.
            // For example, pjDate_mm_dd_yy_hh_mmAM under en-US ("M/d/yyyy", "h:mm tt") gives
            // "MM/dd/yy hh:mm tt", and under en-GB ("dd/MM/yyyy", "HH:mm") gives "dd/MM/yy HH:mm".
            string result = "";
            switch (prjApp.DefaultDateFormat)
            {
                case PjDateFormat.pjDate_mm_dd_yy_hh_mmAM:
                    {
                        if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("M"))
                        {
                            if (CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern.Contains("tt"))
                            {
                                // In a .NET custom format, "/" and ":" stand for the culture's
                                // date and time separators, not literal characters. Under a
                                // culture whose date separator is ".", this pattern therefore
                                // prints dots.
                                result = "MM/dd/yy hh:mm tt";
                            }
                            else
                            {
                                result = "MM/dd/yy HH:mm";
                            }
                        }
                        else if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("d"))
                        {
                            if (CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern.Contains("tt"))
                            {
                                result = "dd/MM/yy hh:mm tt";
                            }
                            else
                            {
                                result = "dd/MM/yy HH:mm";
                            }
                        }
                        else
                        {
                            // Short date patterns that start with neither "M" nor "d", such as
                            // "yyyy/MM/dd", land in this year-first branch.
                            if (CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern.Contains("tt"))
                            {
                                result = "yy/MM/dd hh:mm tt";
                            }
                            else
                            {
                                result = "yy/MM/dd HH:mm";
                            }
                        }
                        break;
                    }
                case PjDateFormat.pjDate_mm_dd_yy:
                    {
                        if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("M"))
                        {
                            result = "MM/dd/yy";
                        }
                        else if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("d"))
                        {
                            result = "dd/MM/yy";
                        }
                        else
                        {
                            result = "yy/MM/dd";
                        }
                        break;
                    }
                case PjDateFormat.pjDate_mmmm_dd_yyyy_hh_mmAM:
                    {
                        // "MMMM" prints the full month name and "MMM" the abbreviated one, both in
                        // the current culture's language.
                        if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("M"))
                        {
                            if (CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern.Contains("tt"))
                            {
                                result = "MMMM dd, yyyy hh:mm tt";
                            }
                            else
                            {
                                result = "MMMM dd, yyyy HH:mm";
                            }
                        }
                        else if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("d"))
                        {
                            if (CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern.Contains("tt"))
                            {
                                result = "dd MMMM, yyyy hh:mm tt";
                            }
                            else
                            {
                                result = "dd MMMM, yyyy HH:mm";
                            }
                        }
                        else
                        {
                            if (CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern.Contains("tt"))
                            {
                                result = "yyyy, MMMM dd hh:mm tt";
                            }
                            else
                            {
                                result = "yyyy, MMMM dd HH:mm";
                            }
                        }
                        break;
                    }
                case PjDateFormat.pjDate_mmmm_dd_yyyy:
                    {
                        if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("M"))
                        {
                            result = "MMMM dd, yyyy";
                        }
                        else if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("d"))
                        {
                            result = "dd MMMM, yyyy";
                        }
                        else
                        {
                            result = "yyyy, MMMM dd";
                        }
                        break;
                    }
                case PjDateFormat.pjDate_mmm_dd_hh_mmAM:
                    {
                        if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("M"))
                        {
                            if (CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern.Contains("tt"))
                            {
                                result = "MMM dd hh:mm tt";
                            }
                            else
                            {
                                result = "MMM dd HH:mm";
                            }
                        }
                        else if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("d"))
                        {
                            if (CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern.Contains("tt"))
                            {
                                result = "dd MMM hh:mm tt";
                            }
                            else
                            {
                                result = "dd MMM HH:mm";
                            }
                        }
                        else
                        {
                            // For year-first cultures this case does not build a custom pattern.
                            // It returns the culture's plain short date pattern, so the time part
                            // is dropped.
                            result = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;
                        }
                        break;
                    }
                case PjDateFormat.pjDate_mmm_dd_yyy:
                    {
                        if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("M"))
                        {
                            // "yyy" prints the year with at least three digits, so a four-digit
                            // year such as 2024 appears in full.
                            result = "MMM dd, yyy";
                        }
                        else if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("d"))
                        {
                            result = "dd MMM, yyy";
                        }
                        else
                        {
                            result = "yyy, MMM dd";
                        }
                        break;
                    }
                case PjDateFormat.pjDate_mmmm_dd:
                    {
                        // Formats without a year have only two orders, so only a day-first culture
                        // moves the day ahead. Month-first and year-first cultures both get month
                        // before day.
                        if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("d"))
                        {
                            result = "dd MMMM";
                        }
                        else
                        {
                            result = "MMMM dd";
                        }
                        break;
                    }
                case PjDateFormat.pjDate_mmm_dd:
                    {
                        if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("d"))
                        {
                            result = "dd MMM";
                        }
                        else
                        {
                            result = "MMM dd";
                        }

                        break;
                    }
                case PjDateFormat.pjDate_ddd_mm_dd_yy_hh_mmAM:
                    {
                        if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("M"))
                        {
                            if (CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern.Contains("tt"))
                            {
                                result = "ddd MM/dd/yy hh:mm tt";
                            }
                            else
                            {
                                result = "ddd MM/dd/yy HH:mm";
                            }
                        }
                        else if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("d"))
                        {
                            if (CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern.Contains("tt"))
                            {
                                result = "ddd dd/MM/yy hh:mm tt";
                            }
                            else
                            {
                                result = "ddd dd/MM/yy HH:mm";
                            }
                        }
                        else
                        {
                            if (CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern.Contains("tt"))
                            {
                                result = "ddd yy/MM/dd hh:mm tt";
                            }
                            else
                            {
                                result = "ddd yy/MM/dd HH:mm";
                            }
                        }
                        break;
                    }
                case PjDateFormat.pjDate_ddd_mm_dd_yy:
                    {
                        if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("M"))
                        {
                            result = "ddd MM/dd/yy";
                        }
                        else if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("d"))
                        {
                            result = "ddd dd/MM/yy";
                        }
                        else
                        {
                            result = "ddd yy/MM/dd";
                        }
                        break;
                    }
                case PjDateFormat.pjDate_ddd_mmm_dd_yyy:
                    {
                        if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("M"))
                        {
                            result = "ddd MMM dd yyy";
                        }
                        else if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("d"))
                        {
                            result = "ddd dd MMM yyy";
                        }
                        else
                        {
                            result = "ddd yyy MMM dd";
                        }
                        break;
                    }
                case PjDateFormat.pjDate_ddd_hh_mmAM:
                    {
                        // Time-only formats depend on ShortTimePattern alone; the date pattern is
                        // not consulted.
                        if (CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern.Contains("tt"))
                        {
                            result = "ddd hh:mm tt";
                        }
                        else
                        {
                            result = "ddd HH:mm";
                        }

                        break;
                    }
                case PjDateFormat.pjDate_mm_dd:
                    {
                        if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("d"))
                        {
                            result = "dd/MM";
                        }
                        else
                        {
                            result = "MM/dd";
                        }

                        break;
                    }
                case PjDateFormat.pjDate_dd:
                    {
                        // "dd" is the two-digit day of the month whatever the culture.
                        result = "dd";
                        break;
                    }
                case PjDateFormat.pjDate_hh_mmAM:
                    {
                        if (CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern.Contains("tt"))
                        {
                            result = "hh:mm tt";
                        }
                        else
                        {
                            result = "HH:mm";
                        }
                        break;
                    }
                case PjDateFormat.pjDate_ddd_mmm_dd:
                    {
                        if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("d"))
                        {
                            result = "ddd dd MMM";
                        }
                        else
                        {
                            result = "ddd MMM dd";
                        }

                        break;
                    }
                case PjDateFormat.pjDate_ddd_mm_dd:
                    {
                        if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("d"))
                        {
                            result = "ddd dd/MM";
                        }
                        else
                        {
                            result = "ddd MM/dd";
                        }

                        break;
                    }
                case PjDateFormat.pjDate_ddd_dd:
                    {
                        result = "ddd dd";
                        break;
                    }
                case PjDateFormat.pjDate_Www_dd:
                    {
                        // This case passes the culture's short date pattern through unchanged.
                        result = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;
                        break;
                    }
                case PjDateFormat.pjDate_Www_dd_yy_hh_mmAM:
                    {
                        // This case also returns the culture's short date pattern unchanged, so
                        // the output has no time part.
                        result = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;
                        break;
                    }
                case PjDateFormat.pjDate_mm_dd_yyyy:
                    {
                        if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("M"))
                        {
                            result = "MM/dd/yyyy";
                        }
                        else if (CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("d"))
                        {
                            result = "dd/MM/yyyy";
                        }
                        else
                        {
                            result = "yyyy/MM/dd";
                        }
                        break;
                    }
                case PjDateFormat.pjDateDefault:
                // pjDateDefault and any value not listed share the culture's short date pattern,
                // so every path assigns result before it is returned.
                default:
                    {
                        result = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;
                        break;
                    }
            }
            return result;
        }

        public static MSProjectUtilities.Fields.IMSPField GetMSPField(this Application prjApp, PjField fieldConstant)
        {
            // Forwards to MSPField.FromFieldConstant with prjApp.Application, whereas the
            // name-based overload below passes prjApp itself.
            return MSProjectUtilities.Fields.MSPField.FromFieldConstant(fieldConstant, prjApp.Application);
        }

        public static MSProjectUtilities.Fields.IMSPField GetMSPField(this Application prjApp, string fieldName, PjFieldType fieldType)
        {
            // Field names are resolved within the given field type, so the same name can map to
            // different fields for tasks and resources.
            return MSProjectUtilities.Fields.MSPField.FromFieldName(fieldName, prjApp, fieldType);
        }

        /// <summary>
        /// The three DoesFieldExist overloads accept a name, a PjField or a raw int. All three
        /// forward to MSPFieldHelper's check against the active project.
        /// </summary>
        public static bool DoesFieldExist(this Application prjApp, string fieldName)
        {
            return MSPFieldHelper.DoesFieldExistInActiveProject(prjApp, fieldName);
        }

        public static bool DoesFieldExist(this Application prjApp, PjField fieldConstant)
        {
            return MSPFieldHelper.DoesFieldExistInActiveProject(prjApp, fieldConstant);
        }

        public static bool DoesFieldExist(this Application prjApp, int fieldConstant)
        {
            return MSPFieldHelper.DoesFieldExistInActiveProject(prjApp, fieldConstant);
        }

        #region Selected Tasks
        /// <summary>
        /// Never returns null. A null application, selection or Tasks collection, or an empty
        /// selection, gives an empty array.
        /// </summary>
        public static Microsoft.Office.Interop.MSProject.Task[] SelectedTasks(this Application prjApp)
        {
            if (prjApp != null && prjApp.ActiveSelection != null && prjApp.ActiveSelection.Tasks != null && prjApp.ActiveSelection.Tasks.Count > 0)
            {
                return prjApp.ActiveSelection.Tasks.ToArray();
            }

            return new Task[] { };
        }

        /// <summary>
        /// Uses the same guard as SelectedTasks, but returns null instead of an empty result when
        /// nothing is selected.
        /// </summary>
        public static Microsoft.Office.Interop.MSProject.Task FirstSelectedTask(this Application prjApp)
        {
            if (prjApp != null && prjApp.ActiveSelection != null && prjApp.ActiveSelection.Tasks != null && prjApp.ActiveSelection.Tasks.Count > 0)
            {
                // Office COM collections are indexed from 1, so index 1 is the first selected
                // task.
                return prjApp.ActiveSelection.Tasks[1];
            }

            return null;
        }
        #endregion

        #region Project Files
        /// <summary>
        /// Scans the open projects one by one and compares FullName with ==, which is an exact,
        /// case-sensitive string match. A path that differs only in letter case or form returns
        /// null.
        /// </summary>
        public static Microsoft.Office.Interop.MSProject.Project GetOpenProjectFile(this Application prjApp, string projectFullName)
        {
            foreach (Microsoft.Office.Interop.MSProject.Project openProject in prjApp.Projects)
            {
                if (openProject.FullName == projectFullName)
                {
                    return openProject;
                }
            }

            return null;
        }
        #endregion

        /// <summary>
        /// Unlike SelectedTasks, this does not check Count. A non-null but empty Tasks collection
        /// still returns true.
        /// </summary>
        public static bool ActiveSelectionHasTasks(this Application prjApp)
        {
            if (prjApp == null)
            {
                return false;
            }

            if (prjApp.ActiveSelection == null)
            {
                return false;
            }

            if (prjApp.ActiveSelection.Tasks == null)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Convert a FieldName to a FieldConstant. All checks made against the fields "corrected" with any
        /// we need correted in the field name for public API limitations.
        /// </summary>
        public static PjField FieldNameToFieldConstant2(this Application prjApp, string fieldName, PjFieldType fieldType = PjFieldType.pjTask)
        {
            // A null application returns the constant 0 cast to PjField instead of throwing.
            // Callers that compare against real field constants will find no match.
            if(prjApp == null)
            {
                return (PjField)0;
            }

            // The interop lookup's result goes through MSPFieldHelper.GetCorrectedField before it
            // is returned. Exceptions from the name lookup are not caught here; GetFieldCustomName
            // relies on its own catch for unknown names.
            return MSPFieldHelper.GetCorrectedField(prjApp.FieldNameToFieldConstant(fieldName, fieldType));
        }

        #region Project files
        /// <summary>
        /// Opens a project file in MSProject.
        /// </summary>
        /// <param name="prjApp">An instance of the MS Project UI Application (Microsoft.Office.Interop.MSProject.Application)</param>
        /// <param name="filePath">The file path of the project file to open.</param>
        /// <param name="readOnly">sets whether the project file should be opened as read only.. Otherwise, false.</param>
        public static Microsoft.Office.Interop.MSProject.Project OpenProjectFile(this Application prjApp, string filePath, bool readOnly)
        {
            // projectAlreadyOpen records whether the file was open before this call. Only a
            // project opened by this call has its window hidden at the end, so a project the user
            // already had open stays visible.
            Microsoft.Office.Interop.MSProject.Project result;
            bool projectAlreadyOpen = false;
            bool projectOpen = false;

            if (MSPProjectUtilities.ProjectFileIsOpen(prjApp, filePath))
            {
                projectAlreadyOpen = true;
                projectOpen = true;
            }

            try
            {
                if(!projectOpen) //if it's already open, just move along...
                {
                    // readOnly is the second positional argument, and the omitted arguments take
                    // their defaults. The resource-pool argument asks MS Project to prompt about
                    // the pool. The returned object is cast to bool to learn whether the open
                    // succeeded.
                    projectOpen = (bool)prjApp.FileOpenEx(filePath, readOnly, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, PjPoolOpen.pjPromptPool);
                }

                if(projectOpen)
                {
                    // The lookup matches filePath against each project's FullName exactly, so both
                    // must be written the same way for a project to be found.
                    result = GetOpenProjectFile(prjApp, filePath);
                }
                else
                {
                    result = null;
                }
            }
            catch (Exception)
            {
                // Any exception from opening the file or looking it up yields null. A null result
                // skips the window hiding below.
                result = null;
            }

            if ((!projectAlreadyOpen) && result != null)
            {
                // The window is hidden by the project's full name, which leaves the project loaded
                // but out of view.
                prjApp.WindowHide(result.FullName);
            }

            return result;
        }
        #endregion

        public static string AssignmentFieldConstantToFieldName(this Application prjApp, PjAssignmentField aField)
        {
            // The enum member's name, for example "pjAssignmentWork", is the fallback if the
            // mapping or the name lookup throws. A value with no named member falls back to its
            // number.
            string result = aField.ToString();

            try
            {
                PjField field = MSProjectUtilities.Utilities.MSPAssignmentUtilities.PjAssignmentFieldToPjField(aField);
                // Task notes are swapped for the sheet-notes constant before the name lookup, as
                // in FixedFieldConstantToFieldName. Resource notes are not swapped here.
                if (field == PjField.pjTaskNotes)
                {
                    field = PjField.pjTaskSheetNotes;
                }
                result = prjApp.FieldConstantToFieldName(field);
            }
            catch (Exception)
            { }

            return result;
        }

        public static string FixedFieldConstantToFieldName(this Application prjApp, PjField f)
        {
            // Task and resource notes are replaced by their sheet-notes constants before
            // conversion. There is no catch, so lookup exceptions reach the caller.
            if (f == PjField.pjTaskNotes)
            {
                return prjApp.FieldConstantToFieldName(PjField.pjTaskSheetNotes);
            }
            else if (f == PjField.pjResourceNotes)
            {
                return prjApp.FieldConstantToFieldName(PjField.pjResourceSheetNotes);
            }
            else
            {
                return prjApp.FieldConstantToFieldName(f);
            }
        }

        #region "View" routines
        public static ViewSingle GetActiveView(this Application prjApp)
        {
            // With no application or no active project, the method returns null before touching
            // any view.
            if (prjApp == null || prjApp.ActiveProject == null)
            {
                return null;
            }

            var prj = prjApp.ActiveProject;
            // CurrentView holds the active view's name, which is then used as the key into
            // ViewsSingle.
            var viewName = prj.CurrentView;
            if (string.IsNullOrWhiteSpace(viewName))
            {
                return null;
            }

            try
            {
                // A name that ViewsSingle cannot resolve, or an item that is not a ViewSingle,
                // throws. The catch turns either case into null.
                return (ViewSingle)prj.ViewsSingle[viewName];
            }
            catch (Exception)
            {
                return null;
            }
        }

        public static bool IsActiveViewANormalTaskView(this Application prjApp)
        {
            // The null-conditional passes null on when prjApp is null. What happens then is
            // decided by MSPViewUtilities.
            return MSPViewUtilities.IsActiveViewANormalTaskView(prjApp?.ActiveProject);
        }

        public static void ApplyFirstNormalTaskView(this Application prjApp)
        {
            MSPViewUtilities.ApplyFirstNormalTaskView(prjApp?.ActiveProject);
        }

        public static void ApplyFirstResourceSheetView(this Application prjApp)
        {
            MSPViewUtilities.ApplyFirstResourceSheetView(prjApp?.ActiveProject);
        }
        #endregion
    }
}
