/*
 * Answers questions about Microsoft Project fields through the Project interop API and maps a
 * start/finish pair selector to concrete field constants. The existence checks ask the running
 * application to translate a name or constant and treat any failure as "does not exist". The flag
 * test uses the list of known non-custom Yes/No fields to rule fields out, then probes a task by
 * writing to it. The three StartFinishFields mappers share one selector enum, so a start field,
 * its matching finish field and a baseline save target can be derived from the same value.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using MSProject = Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities
{
    public partial class MSPFieldHelper : IMSPFieldHelper, IDisposable
    {
        /// <summary>
        /// Looks the name up only as a task field. The returned constant is discarded; the method
        /// only records whether the lookup completed. Any exception, including one from an unknown
        /// name or a null application, becomes false.
        /// </summary>
        public static bool DoesFieldExistInActiveProject(MSProject.Application prjApp, string fieldName)
        {
            try
            {
                // The call is made only for its side effect of throwing on an unknown name, so no
                // result is kept.
                prjApp.FieldNameToFieldConstant2(fieldName, MSProject.PjFieldType.pjTask);
                return true;
            }
            catch (Exception)
            {
                // Catching every exception type means a COM failure unrelated to the field name is
                // also reported as "field does not exist".
                return false;
            }
        }

        /// <summary>
        /// Works in the opposite direction from the name overload: it asks the application for the
        /// display name of a constant. A constant is treated as existing only when translation
        /// succeeds and returns something other than the placeholder text.
        /// </summary>
        public static bool DoesFieldExistInActiveProject(MSProject.Application prjApp, MSProject.PjField fieldConstant)
        {
            try
            {
                var fieldName = prjApp.FieldConstantToFieldName(fieldConstant);
                // The comparison is exact and case-sensitive. Any other returned text, including
                // an empty string, counts as existing.
                if (fieldName == "<Unavailable>")
                {
                    return false;
                }

                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Shares its logic with the PjField overload but accepts a raw integer.
        /// </summary>
        public static bool DoesFieldExistInActiveProject(MSProject.Application prjApp, int fieldConstant)
        {
            try
            {
                // Casting an int to an enum does not check the value, so any integer reaches the
                // application call. Invalid values are caught only if the call throws or returns
                // the placeholder text.
                var fieldName = prjApp.FieldConstantToFieldName((MSProject.PjField)fieldConstant);
                if (fieldName == "<Unavailable>")
                {
                    return false;
                }

                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Decides whether a field behaves as a custom Yes/No flag by probing live task data, so it
        /// can change the project while it runs. A null project, a field on the non-custom list, or
        /// a project with no usable tasks all give false. Otherwise only the first non-null,
        /// non-summary task decides the answer.
        /// </summary>
        public static bool IsFieldCustomFlag(MSProject.Project prj, MSProject.PjField prjField)
        {
            if (prj != null)
            {
                // The list is rebuilt on every call and searched linearly with LINQ Contains, so
                // the cost grows with each field added there.
                if (!GetNonCustomFlagFields().Contains(prjField))
                {
                    // The loop returns from inside on the first qualifying task, so later tasks
                    // are never examined.
                    foreach (MSProject.Task task in prj.Tasks)
                    {
                        if (task != null)
                        {
                            // Summary tasks are skipped and have no influence on the result.
                            if (task.Summary == false)
                            {
                                // GetField returns the displayed text, so the test that follows
                                // compares strings rather than typed values.
                                string retval = task.GetField(prjField);
                                // Only the exact texts "Yes" and "No" count as flag-like. A task
                                // whose value has any other text, such as a date or a number, ends
                                // the check with false.
                                if (retval == "Yes" || retval == "No")
                                {
                                    try
                                    {
                                        // Builds a value the field should not accept, for example
                                        // "Yes" becomes "Yes1". If this write succeeds, the next
                                        // line puts the original text back.
                                        task.SetField(prjField, retval + 1.ToString());
                                        task.SetField(prjField, retval);
                                        // Both writes succeeded, so the field accepted arbitrary
                                        // text and is reported as not a flag.
                                        return false;
                                    }
                                    catch (Exception)
                                    {
                                        // An exception from either SetField lands here. If the
                                        // first write succeeded and only the restore failed, the
                                        // task keeps the altered value and the method still
                                        // returns true.
                                        return true;
                                    }
                                }
                                else
                                {
                                    // A non-Yes/No value on the first qualifying task rules the
                                    // field out immediately.
                                    return false;
                                }
                            }
                        }
                    }
                }
                else
                {
                    return false;
                }
            }

            // Reached for a null project or when no task is both non-null and non-summary.
            return false;
        }

        /// <summary>
        /// Lists built-in Yes/No fields for tasks, resources and assignment-related items together.
        /// IsFieldCustomFlag rejects these before it probes any task. Each call returns a new
        /// array, so callers may modify the result without affecting later calls.
        /// </summary>
        public static MSProject.PjField[] GetNonCustomFlagFields()
        {
            // A list is filled and then copied to an array; order has no meaning to Contains, and
            // a repeated entry only lengthens the search.
            List<MSProject.PjField> fieldList = new List<MSProject.PjField>();

            fieldList.Add(MSProject.PjField.pjTaskActive);
            fieldList.Add(MSProject.PjField.pjTaskIsAssignment);
            fieldList.Add(MSProject.PjField.pjResourceBudget);
            fieldList.Add(MSProject.PjField.pjResourceCanLevel);
            fieldList.Add(MSProject.PjField.pjTaskConfirmed);
            fieldList.Add(MSProject.PjField.pjResourceConfirmed);
            fieldList.Add(MSProject.PjField.pjTaskCritical);
            fieldList.Add(MSProject.PjField.pjTaskEffortDriven);
            fieldList.Add(MSProject.PjField.pjResourceEnterprise);
            fieldList.Add(MSProject.PjField.pjResourceEnterpriseRequiredValues);
            fieldList.Add(MSProject.PjField.pjResourceEnterpriseTeamMember);
            fieldList.Add(MSProject.PjField.pjTaskEstimated);
            fieldList.Add(MSProject.PjField.pjTaskExternalTask);
            fieldList.Add(MSProject.PjField.pjResourceEnterpriseGeneric);
            fieldList.Add(MSProject.PjField.pjResourceGroupbySummary);
            fieldList.Add(MSProject.PjField.pjTaskHideBar);
            fieldList.Add(MSProject.PjField.pjTaskIgnoreResourceCalendar);
            fieldList.Add(MSProject.PjField.pjTaskIgnoreWarnings);
            fieldList.Add(MSProject.PjField.pjImportResource);
            fieldList.Add(MSProject.PjField.pjTaskLevelAssignments);
            fieldList.Add(MSProject.PjField.pjTaskLevelCanSplit);
            fieldList.Add(MSProject.PjField.pjTaskLinkedFields);
            fieldList.Add(MSProject.PjField.pjResourceLinkedFields);
            // An enum cast from an integer is accepted whether or not it matches a named member,
            // and Contains compares it by numeric value.
            fieldList.Add((MSProject.PjField)188745065);
            fieldList.Add(MSProject.PjField.pjTaskMarked);
            fieldList.Add(MSProject.PjField.pjTaskMilestone);
            fieldList.Add(MSProject.PjField.pjTaskOverallocated);
            fieldList.Add(MSProject.PjField.pjResourceOverallocated);
            fieldList.Add(MSProject.PjField.pjTaskPlaceholder);
            fieldList.Add(MSProject.PjField.pjTaskIsPublished);
            fieldList.Add(MSProject.PjField.pjTaskRecurring);
            fieldList.Add(MSProject.PjField.pjTaskResponsePending);
            fieldList.Add(MSProject.PjField.pjTaskResponsePending);
            fieldList.Add(MSProject.PjField.pjTaskRollup);
            fieldList.Add(MSProject.PjField.pjTaskSubprojectReadOnly);
            fieldList.Add(MSProject.PjField.pjTaskSummary);
            fieldList.Add(MSProject.PjField.pjTaskTeamStatusPending);
            fieldList.Add(MSProject.PjField.pjResourceTeamStatusPending);
            fieldList.Add(MSProject.PjField.pjTaskUpdateNeeded);
            fieldList.Add(MSProject.PjField.pjResourceUpdateNeeded);
            fieldList.Add(MSProject.PjField.pjTaskWarning);
            
            // ToArray produces an independent copy, so the list is not shared with callers.
            return fieldList.ToArray();
        }

        /// <summary>
        /// Translates a selector into its start field. GetFinishField must cover the same selector
        /// members with matching numbers, for example Start3_Finish3 gives pjTaskStart3 here and
        /// pjTaskFinish3 there.
        /// </summary>
        public static MSProject.PjField GetStartField(StartFinishFields sfFields)
        {
            switch (sfFields)
            {
                case StartFinishFields.Start_Finish:
                    return MSProject.PjField.pjTaskStart;
                case StartFinishFields.Start1_Finish1:
                    return MSProject.PjField.pjTaskStart1;
                case StartFinishFields.Start2_Finish2:
                    return MSProject.PjField.pjTaskStart2;
                case StartFinishFields.Start3_Finish3:
                    return MSProject.PjField.pjTaskStart3;
                case StartFinishFields.Start4_Finish4:
                    return MSProject.PjField.pjTaskStart4;
                case StartFinishFields.Start5_Finish5:
                    return MSProject.PjField.pjTaskStart5;
                case StartFinishFields.Start6_Finish6:
                    return MSProject.PjField.pjTaskStart6;
                case StartFinishFields.Start7_Finish7:
                    return MSProject.PjField.pjTaskStart7;
                case StartFinishFields.Start8_Finish8:
                    return MSProject.PjField.pjTaskStart8;
                case StartFinishFields.Start9_Finish9:
                    return MSProject.PjField.pjTaskStart9;
                case StartFinishFields.Start10_Finish10:
                    return MSProject.PjField.pjTaskStart10;
                case StartFinishFields.ActualStart_ActualFinish:
                    return MSProject.PjField.pjTaskActualStart;
                case StartFinishFields.BaselineStart_BaselineFinish:
                    return MSProject.PjField.pjTaskBaselineStart;
                case StartFinishFields.Baseline1Start_Baseline1Finish:
                    return MSProject.PjField.pjTaskBaseline1Start;
                case StartFinishFields.Baseline2Start_Baseline2Finish:
                    return MSProject.PjField.pjTaskBaseline2Start;
                case StartFinishFields.Baseline3Start_Baseline3Finish:
                    return MSProject.PjField.pjTaskBaseline3Start;
                case StartFinishFields.Baseline4Start_Baseline4Finish:
                    return MSProject.PjField.pjTaskBaseline4Start;
                case StartFinishFields.Baseline5Start_Baseline5Finish:
                    return MSProject.PjField.pjTaskBaseline5Start;
                case StartFinishFields.Baseline6Start_Baseline6Finish:
                    return MSProject.PjField.pjTaskBaseline6Start;
                case StartFinishFields.Baseline7Start_Baseline7Finish:
                    return MSProject.PjField.pjTaskBaseline7Start;
                case StartFinishFields.Baseline8Start_Baseline8Finish:
                    return MSProject.PjField.pjTaskBaseline8Start;
                case StartFinishFields.Baseline9Start_Baseline9Finish:
                    return MSProject.PjField.pjTaskBaseline9Start;
                case StartFinishFields.Baseline10Start_Baseline10Finish:
                    return MSProject.PjField.pjTaskBaseline10Start;
                default:
                    break;
            }

            // An unmapped selector yields the PjField value 0 instead of throwing, so callers must
            // check for 0 before using the result as a field.
            return 0;
        }

        /// <summary>
        /// Mirrors GetStartField case by case. Any selector member added to one switch must be
        /// added to the other, or the pair will resolve to one real field and 0.
        /// </summary>
        public static MSProject.PjField GetFinishField(StartFinishFields sfFields)
        {
            switch (sfFields)
            {
                case StartFinishFields.Start_Finish:
                    return MSProject.PjField.pjTaskFinish;
                case StartFinishFields.Start1_Finish1:
                    return MSProject.PjField.pjTaskFinish1;
                case StartFinishFields.Start2_Finish2:
                    return MSProject.PjField.pjTaskFinish2;
                case StartFinishFields.Start3_Finish3:
                    return MSProject.PjField.pjTaskFinish3;
                case StartFinishFields.Start4_Finish4:
                    return MSProject.PjField.pjTaskFinish4;
                case StartFinishFields.Start5_Finish5:
                    return MSProject.PjField.pjTaskFinish5;
                case StartFinishFields.Start6_Finish6:
                    return MSProject.PjField.pjTaskFinish6;
                case StartFinishFields.Start7_Finish7:
                    return MSProject.PjField.pjTaskFinish7;
                case StartFinishFields.Start8_Finish8:
                    return MSProject.PjField.pjTaskFinish8;
                case StartFinishFields.Start9_Finish9:
                    return MSProject.PjField.pjTaskFinish9;
                case StartFinishFields.Start10_Finish10:
                    return MSProject.PjField.pjTaskFinish10;
                case StartFinishFields.ActualStart_ActualFinish:
                    return MSProject.PjField.pjTaskActualFinish;
                case StartFinishFields.BaselineStart_BaselineFinish:
                    return MSProject.PjField.pjTaskBaselineFinish;
                case StartFinishFields.Baseline1Start_Baseline1Finish:
                    return MSProject.PjField.pjTaskBaseline1Finish;
                case StartFinishFields.Baseline2Start_Baseline2Finish:
                    return MSProject.PjField.pjTaskBaseline2Finish;
                case StartFinishFields.Baseline3Start_Baseline3Finish:
                    return MSProject.PjField.pjTaskBaseline3Finish;
                case StartFinishFields.Baseline4Start_Baseline4Finish:
                    return MSProject.PjField.pjTaskBaseline4Finish;
                case StartFinishFields.Baseline5Start_Baseline5Finish:
                    return MSProject.PjField.pjTaskBaseline5Finish;
                case StartFinishFields.Baseline6Start_Baseline6Finish:
                    return MSProject.PjField.pjTaskBaseline6Finish;
                case StartFinishFields.Baseline7Start_Baseline7Finish:
                    return MSProject.PjField.pjTaskBaseline7Finish;
                case StartFinishFields.Baseline8Start_Baseline8Finish:
                    return MSProject.PjField.pjTaskBaseline8Finish;
                case StartFinishFields.Baseline9Start_Baseline9Finish:
                    return MSProject.PjField.pjTaskBaseline9Finish;
                case StartFinishFields.Baseline10Start_Baseline10Finish:
                    return MSProject.PjField.pjTaskBaseline10Finish;
                default:
                    break;
            }

            // As in GetStartField, an unmatched selector gives 0, so neither method throws for an
            // unexpected value.
            return 0;
        }

        /// <summary>
        /// Maps a selector to the target used when saving a baseline. Custom Start/Finish pairs map
        /// to the interim targets and BaselineN pairs map to the numbered baselines.
        /// </summary>
        public static MSProject.PjSaveBaselineTo GetSaveBaselineTo(StartFinishFields sfFields)
        {
            switch (sfFields)
            {
                case StartFinishFields.Start1_Finish1:
                    return MSProject.PjSaveBaselineTo.pjIntoStart_Finish1;
                case StartFinishFields.Start2_Finish2:
                    return MSProject.PjSaveBaselineTo.pjIntoStart_Finish2;
                case StartFinishFields.Start3_Finish3:
                    return MSProject.PjSaveBaselineTo.pjIntoStart_Finish3;
                case StartFinishFields.Start4_Finish4:
                    return MSProject.PjSaveBaselineTo.pjIntoStart_Finish4;
                case StartFinishFields.Start5_Finish5:
                    return MSProject.PjSaveBaselineTo.pjIntoStart_Finish5;
                case StartFinishFields.Start6_Finish6:
                    return MSProject.PjSaveBaselineTo.pjIntoStart_Finish6;
                case StartFinishFields.Start7_Finish7:
                    return MSProject.PjSaveBaselineTo.pjIntoStart_Finish7;
                case StartFinishFields.Start8_Finish8:
                    return MSProject.PjSaveBaselineTo.pjIntoStart_Finish8;
                case StartFinishFields.Start9_Finish9:
                    return MSProject.PjSaveBaselineTo.pjIntoStart_Finish9;
                case StartFinishFields.Start10_Finish10:
                    return MSProject.PjSaveBaselineTo.pjIntoStart_Finish10;
                case StartFinishFields.BaselineStart_BaselineFinish:
                    return MSProject.PjSaveBaselineTo.pjIntoBaseline;
                case StartFinishFields.Baseline1Start_Baseline1Finish:
                    return MSProject.PjSaveBaselineTo.pjIntoBaseline1;
                case StartFinishFields.Baseline2Start_Baseline2Finish:
                    return MSProject.PjSaveBaselineTo.pjIntoBaseline2;
                case StartFinishFields.Baseline3Start_Baseline3Finish:
                    return MSProject.PjSaveBaselineTo.pjIntoBaseline3;
                case StartFinishFields.Baseline4Start_Baseline4Finish:
                    return MSProject.PjSaveBaselineTo.pjIntoBaseline4;
                case StartFinishFields.Baseline5Start_Baseline5Finish:
                    return MSProject.PjSaveBaselineTo.pjIntoBaseline5;
                case StartFinishFields.Baseline6Start_Baseline6Finish:
                    return MSProject.PjSaveBaselineTo.pjIntoBaseline6;
                case StartFinishFields.Baseline7Start_Baseline7Finish:
                    return MSProject.PjSaveBaselineTo.pjIntoBaseline7;
                case StartFinishFields.Baseline8Start_Baseline8Finish:
                    return MSProject.PjSaveBaselineTo.pjIntoBaseline8;
                case StartFinishFields.Baseline9Start_Baseline9Finish:
                    return MSProject.PjSaveBaselineTo.pjIntoBaseline9;
                case StartFinishFields.Baseline10Start_Baseline10Finish:
                    return MSProject.PjSaveBaselineTo.pjIntoBaseline10;
                // Start_Finish, ActualStart_ActualFinish and any other unlisted value land here. A
                // caller therefore cannot tell them apart from BaselineStart_BaselineFinish by the
                // return value, and a save call would write into the main baseline.
                default:
                    return MSProject.PjSaveBaselineTo.pjIntoBaseline;
            }
        }
    }
}
