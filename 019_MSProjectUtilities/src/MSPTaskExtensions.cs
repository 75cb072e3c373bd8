/*
 * Extension methods over the Microsoft Project interop Task and Tasks objects, gathering lookup,
 * selection, field reading and writing, dependency queries, merging and baseline helpers in one
 * static class. Many methods only delegate to MSPTaskUtilities, MSPCalendarUtilities or
 * MSPDependencyUtilities. Others drive the running Project application through its selection:
 * Select finds a task by UniqueID with FindEx, and MarkOnTrack and SetBaseline then act on that
 * selection, so selecting has to come first. GetApplication is the shared way to reach the
 * Application, and it falls back to MSPApplicationUtilities when the object cannot supply one. An
 * optional IMSPIntegratedProjectHelper maps tasks to UIDs wherever tasks are compared or searched
 * for. Many methods answer null input with false, null, zero or an empty result, and many of them
 * swallow COM exceptions.
 */
using System;
using System.IO;
using MsPjMain = Microsoft.Office.Interop.MSProject;
using System.Collections.Generic;
using System.Linq;
using MSProjectUtilities.MultiProject;
using MSProjectUtilities.Tasks;
using MSProjectUtilities.Proxies;
using Newtonsoft.Json;
using MSProjectUtilities.Models;
using System.Collections;
using MSProjectUtilities.Events;
using MSProjectUtilities.Extensions;
using Newtonsoft.Json.Linq;
using Prism.Events;
using Prism.Ioc;
using CyraVik.Common.FileServices;

namespace MSProjectUtilities
{
    /// <summary>
    /// The class has no fields and holds no state, so every method works only on its arguments and
    /// on the running Project application they lead to.
    /// </summary>
    public static class MSPTaskExtensions
    {
        #region MSPTask Related Extensions

        #region Element Related
        /// <summary>
        /// Reads the Application reference from the task itself first. If that COM property read
        /// throws or yields null, it falls back to
        /// MSPApplicationUtilities.GetMSPProjectApplication, so the task overload and the
        /// collection overload resolve the application the same way. The result can still be null
        /// if the fallback also returns null.
        /// </summary>
        public static MsPjMain.Application GetApplication(this MsPjMain.Task pjThing)
        {
            MsPjMain.Application a;

            // A failure here is swallowed and treated exactly like a null Application, so the
            // fallback below handles both cases.
            try
            {
                a = pjThing.Application;
            }
            catch (Exception e)
            {
                a = null; 
            }

            // Reached both after a caught exception and when the property returned null.
            if (a == null)
            {
                a = MSPApplicationUtilities.GetMSPProjectApplication(); 
            }

            return a; 
        }

        /// <summary>
        /// Same lookup as the Task overload, applied to a Tasks collection: the collection's own
        /// Application is tried first, and the shared application lookup is used when that read
        /// fails or gives null.
        /// </summary>
        public static MsPjMain.Application GetApplication(this MsPjMain.Tasks pjThing)
        {
            MsPjMain.Application a;

            try
            {
                a = pjThing.Application;
            }
            catch (Exception e)
            {
                a = null;
            }

            if (a == null)
            {
                a = MSPApplicationUtilities.GetMSPProjectApplication();
            }

            return a;
        }

        /// <summary>
        /// Returns only the UniqueIDs of predecessors that GetExternalLinks classes as external.
        /// Because a HashSet is built, the same UID linked from two different project files appears
        /// only once, and the file it came from is lost.
        /// </summary>
        public static HashSet<int> GetExternalPredecessorsNativeUIDList(this MsPjMain.Task t)
        {
            return GetExternalLinksUIDList(t, true);
        }

        /// <summary>
        /// Successor counterpart of the predecessor UID set, with the same collapsing of equal UIDs
        /// from different files.
        /// </summary>
        public static HashSet<int> GetExternalSuccessorsNativeUIDList(this MsPjMain.Task t)
        {
            return GetExternalLinksUIDList(t, false);
        }

        /// <summary>
        /// Unlike the UID set, this keeps each parsed link together with its project path, in the
        /// order the items appear in UniqueIDPredecessors, and keeps duplicates.
        /// </summary>
        public static List<TaskUniqueIDAndProjectPath> GetExternalPredecessorsInfo(this MsPjMain.Task t)
        {
            return GetExternalLinks(t, true).ToList();
        }

        /// <summary>
        /// Successor counterpart of GetExternalPredecessorsInfo; the entries come from
        /// UniqueIDSuccessors in their written order.
        /// </summary>
        public static List<TaskUniqueIDAndProjectPath> GetExternalSuccessorsInfo(this MsPjMain.Task t)
        {
            return GetExternalLinks(t, false).ToList();
        }

        /// <summary>
        /// Reduces the task's UniqueID modulo MSPIntegratedProjectHelper.BASE_UID_SEED, so a UID
        /// that was offset by whole multiples of the seed maps back to the remainder. With a seed
        /// S, a UniqueID of 3*S + 17 gives 17, and any UniqueID below S is returned unchanged. A
        /// null task gives 0.
        /// </summary>
        public static int GetSourceUID(this MsPjMain.Task t)
        {
            if (t != null)
            {
                return t.UniqueID % MSPIntegratedProjectHelper.BASE_UID_SEED; 
            }

            return 0; 
        }

        /// <summary>
        /// Searches every open project of the task's application for the one that contains the
        /// task. Each top-level project is tested first with IsTaskInProject, and only when it does
        /// not match are the source projects of its subprojects tested. The first match wins, so a
        /// task found in a top-level project is never reported as belonging to one of its
        /// subprojects. Returns null for a null task or when no open project contains it.
        /// </summary>
        public static MsPjMain.Project ProjectObject(this MsPjMain.Task t)
        {
            if (t == null)
            {
                return null; 
            }

            // Resolved through GetApplication so that the fallback lookup applies here too.
            var m = t.GetApplication();

            foreach(MsPjMain.Project p in m.Projects)
            {
                if (p.IsTaskInProject(t))
                {
                    return p;
                }
                else
                {
                    // Inserted projects are tested through SourceProject, so a task reached only
                    // through an insertion is still found.
                    foreach(MsPjMain.Subproject sp in p.Subprojects)
                    {
                        if (sp.SourceProject.IsTaskInProject(t))
                        {
                            return sp.SourceProject; 
                        }
                    }
                }
            }

            return null; 
        }

        /// <summary>
        /// t.Project holds the owning project's name, and FileHelper strips the .mpp extension from
        /// it. A null task gives an empty string rather than null.
        /// </summary>
        public static string ProjectWithoutExtension(this MsPjMain.Task t)
        {
            if (t != null)
            {
                return FileHelper.GetFileNameWithoutExtension(t.Project, ".mpp"); 
            }

            return string.Empty; 
        }

        /// <summary>
        /// Selects the task in the active view by searching the Unique ID column with FindEx. When
        /// a helper is supplied, the UID searched for comes from GetTaskUID instead of the raw
        /// UniqueID. A true result only means that no exception was thrown on the way, not that
        /// FindEx found the row; false comes from a null task or from any exception.
        /// selectEntireRow widens the selection to the whole row afterwards.
        /// </summary>
        public static bool Select(this MsPjMain.Task t, IMSPIntegratedProjectHelper integratedProjectHelper = null, bool selectEntireRow = false)
        {
            if (t == null)
            {
                return false; 
            }

            // All application calls sit inside this try, so any COM failure during the search
            // becomes a false result.
            try
            {
                int UID; 
                // With a helper, the searched value is whatever GetTaskUID returns for the task.
                // That value has to match what the Unique ID column shows in the active view, or
                // FindEx will not land on the row.
                if (integratedProjectHelper != null)
                {
                    UID = integratedProjectHelper.GetTaskUID(t);
                }
                else
                {
                    UID = t.UniqueID;
                }
                
                var pjApp = t.GetApplication();

                // FindEx takes the field by its display name, so the pjTaskUniqueID constant is
                // converted to the name the running application uses for that column.
                var uidFieldName = pjApp.FieldConstantToFieldName(MsPjMain.PjField.pjTaskUniqueID);
                SelectUID(UID, pjApp, uidFieldName); 

                // FirstSelectedTask is the only success check. A null there triggers exactly one
                // more attempt, and the outcome of that second attempt is not examined.
                if (pjApp.FirstSelectedTask() == null)
                {
                    // If the FIND function does not set the active project as the the selected project, quite MS Project has its ways, 
                    // then try the select again. It will take two tries to get it right. 
                    SelectUID(UID, pjApp, uidFieldName);
                }

                // SelectRow is called with no arguments, so it works from where the search left
                // the cursor and extends the selection to the full row.
                if (selectEntireRow)
                {
                    pjApp.SelectRow(); 
                }

                // Reached whether or not the task was actually found, as long as nothing threw.
                return true;
            }
            catch (Exception e)
            {
                return false; 
            }
        }

        /// <summary>
        /// Runs one FindEx for the UID on the Unique ID field with an equals test. If nothing is
        /// found it calls ShowAll(true) on the active project and repeats the same search once. The
        /// second search's result is not returned, so the caller checks success by looking at the
        /// selection afterwards. The field name and "Equals" strings and the pjTaskUniqueID and
        /// pjCompareEquals constants describe the same field and comparison in FindEx's two forms.
        /// </summary>
        private static void SelectUID(int uid, MsPjMain.Application prjApp, string uidFieldName)
        {
            var found = prjApp.FindEx(uidFieldName, "Equals", uid, Type.Missing, Type.Missing, MsPjMain.PjField.pjTaskUniqueID, MsPjMain.PjComparison.pjCompareEquals); 

            if (!found)
            {
                prjApp.ActiveProject.ShowAll(true);
                prjApp.FindEx(uidFieldName, "Equals", uid, Type.Missing, Type.Missing, MsPjMain.PjField.pjTaskUniqueID, MsPjMain.PjComparison.pjCompareEquals);
            }
        }

        /// <summary>
        /// Selects every task in the collection by its row ID. The first task is selected with two
        /// arguments, and every later task is passed an extra trailing true, which separates
        /// starting the selection from continuing it. The application is read from item 1 before
        /// the try, because interop collections are one-based, so a failure there is not caught.
        /// Inside the try, any exception ends the loop and is swallowed, leaving whatever rows were
        /// already selected.
        /// </summary>
        public static void Select(this MsPjMain.Tasks tsks)
        {
            var pjApp = tsks[1].GetApplication(); 
            try
            {
                // counter only tells the first task apart from the rest; it is not a row number.
                int counter = 0; 
                foreach (MsPjMain.Task t in tsks)
                {
                    if (counter == 0)
                    {
                        pjApp.SelectRow(t.ID, false);
                    }
                    else
                    {
                        pjApp.SelectRow(t.ID, false, Type.Missing, Type.Missing, true);
                    }

                    counter++; 
                }
            }
            catch(Exception e)
            { }
        }

        /// <summary>
        /// Marks one task on track by selecting it and then calling UpdateProject with All set to
        /// false, which acts on the selected tasks only, so the Select call has to come first. The
        /// update date is the project's status date when that value parses as a date, and otherwise
        /// the project's current date. pj0to100Percent sets progress between 0 and 100 percent up
        /// to that date. ProjectObject is called for the status date and again for the fallback, so
        /// the task has to belong to an open project.
        /// </summary>
        public static void MarkOnTrack(this MsPjMain.Task t, IMSPIntegratedProjectHelper integratedProjectHelper = null)
        {
            t.Select(integratedProjectHelper); 
            var markDate = t.ProjectObject().StatusDate;
            DateTime value; 

            // StatusDate comes back as a variant that is not always a date; an unset status date
            // can read as text such as NA. The value is therefore round-tripped through ToString
            // and TryParse instead of being cast. The parse uses the current culture, so the text
            // must be in that culture's date format to count as a date.
            if (DateTime.TryParse(markDate.ToString(), out value))
            {
                t.GetApplication().UpdateProject(false, value, MsPjMain.PjProjectUpdate.pj0to100Percent);
            }
            else
            {
                t.GetApplication().UpdateProject(false, t.ProjectObject().CurrentDate, MsPjMain.PjProjectUpdate.pj0to100Percent);
            }
        }

        /// <summary>
        /// Copies the collection into a plain array by index. A null collection gives an empty
        /// array, never null.
        /// </summary>
        public static MsPjMain.Task[] ToArray(this MsPjMain.Tasks tsks)
        {
            var taskSelection = new MsPjMain.Task[0];

            if (tsks != null)
            {
                // The array is first sized to Count, and null entries are removed afterwards, so
                // the final length can be smaller than Count.
                taskSelection = new MsPjMain.Task[tsks.Count];
                for (int i = 0; i < tsks.Count; i++)
                {
                    // Interop collections are one-based, so slot i is filled from item i + 1. For
                    // Count 3, slots 0, 1 and 2 receive items 1, 2 and 3.
                    taskSelection[i] = tsks[i + 1];
                }

                // Null entries, which the collection can hold for blank rows, are dropped here.
                // For example, Count 4 with a blank second row yields three tasks in their
                // original order.
                taskSelection = taskSelection.Where(t => t != null).ToArray();
            }

            return taskSelection;
        }

        /// <summary>
        /// Each enumeration walks the live collection again and builds fresh wrappers. Two passes
        /// over the result therefore give different ReadOnlyTask instances and reflect any change
        /// made to the collection between them. Null entries are skipped.
        /// </summary>
        public static IEnumerable<ReadOnlyTask> ToReadOnlyTaskEnumerable(this MsPjMain.Tasks tsks)
        {
            // These wrappers are built lazily around the live tasks. ToReadOnlyTaskList below
            // instead builds them all at once.
            foreach(MsPjMain.Task t in tsks)
            {
                if (t != null)
                {
                    yield return new ReadOnlyTask(t);
                }
            }
        }

        /// <summary>
        /// Builds every wrapper in one pass, so the list's length and order stay fixed afterwards
        /// even if the collection changes.
        /// </summary>
        public static List<ReadOnlyTask> ToReadOnlyTaskList(this MsPjMain.Tasks tsks)
        {
            var roTaskList = new List<ReadOnlyTask>();

            foreach(MsPjMain.Task t in tsks)
            {
                if (t != null)
                {
                    // Each ReadOnlyTask copies the task's values as they stand at this moment.
                    var roTask = new ReadOnlyTask(t);

                    roTaskList.Add(roTask);
                }
            }

            return roTaskList; 
        }

        /// <summary>
        /// Same filtering as ToReadOnlyTaskList, but it keeps the live interop Task objects. Null
        /// entries are skipped, and a null collection gives an empty list, never null.
        /// </summary>
        public static IList<MsPjMain.Task> ToIList(this MsPjMain.Tasks Tasks)
        {
            var tasksIList = new List<MsPjMain.Task>();

            // Unlike ToReadOnlyTaskList, a null collection is tolerated here rather than failing
            // when enumeration starts.
            if (Tasks != null)
            {
                foreach (MsPjMain.Task t in Tasks)
                {
                    if (t != null)
                    {
                        tasksIList.Add(t);
                    }
                }
            }

            return tasksIList;
        }

        /// <summary>
        /// The UID-only view of GetExternalLinks. Duplicates collapse because the result is a set,
        /// so two links to the same UID in different files count once.
        /// </summary>
        private static HashSet<int> GetExternalLinksUIDList(MsPjMain.Task t, bool getPredecessors)
        {
            return new HashSet<int>(GetExternalLinks(t, getPredecessors).Select(x => x.UniqueID));
        }

        /// <summary>
        /// Parses the task's UniqueIDPredecessors or UniqueIDSuccessors text, a comma-separated
        /// list, and yields one entry for each item that names another project. An item counts as
        /// external when it contains .mpp in any letter case or starts with &lt;&gt;. Plain local
        /// items such as 12FS+1d are skipped. Each external item is split on the directory
        /// separator: the last segment becomes the integer ID, and the earlier segments, joined
        /// back together, become ProjectPath.
        /// </summary>
        private static IEnumerable<TaskUniqueIDAndProjectPath> GetExternalLinks(MsPjMain.Task t, bool getPredecessors)
        {
            // Because this is an iterator, the null check and everything below run only when
            // enumeration starts, not when the method is called. A null task ends the sequence
            // with nothing yielded.
            if (t == null)
            {
                yield break;
            }

            // getPredecessors picks which of the two link strings is parsed; everything after this
            // is shared by both directions.
            string linkValue = getPredecessors ? t.UniqueIDPredecessors : t.UniqueIDSuccessors;
            // An empty or null link string means no links at all, so the sequence ends without
            // yielding anything.
            if (string.IsNullOrEmpty(linkValue))
            {
                yield break;
            }

            // Worked example: the item Plans\Sub.mpp\45 splits into Plans, Sub.mpp and 45, which
            // gives ProjectPath Plans\Sub.mpp and an ID taken from 45. An item <>\45 gives
            // ProjectPath <> and the same ID.
            var predDelimited = linkValue.Split(new char[] { ',' });
            foreach (var pred in predDelimited)
            {
                // The .mpp test ignores case, so Sub.MPP also counts. The <> test uses ordinal
                // comparison and applies only at the start of the item.
                if (pred.IndexOf(".mpp", StringComparison.OrdinalIgnoreCase) >= 0 || pred.StartsWith("<>", StringComparison.Ordinal))
                {
                    var predExternalDelimited = pred.Split(new char[] { Path.DirectorySeparatorChar });
                    if (predExternalDelimited.Length > 0)
                    {
                        // The last segment can still carry the link type and lag text, for example
                        // 45FS+2d. Turning it into a number is left to
                        // MSPDependencyUtilities.GetDependencyIDInt.
                        var predID = MSPDependencyUtilities.GetDependencyIDInt(predExternalDelimited[predExternalDelimited.Length - 1]);
                        // When the item has no separator at all, Take yields nothing and
                        // ProjectPath becomes the empty string, while the whole item is treated as
                        // the ID segment.
                        var predFilePath = string.Join(Path.DirectorySeparatorChar.ToString(), predExternalDelimited.Take(predExternalDelimited.Length - 1));
                        // Entries are yielded one at a time, so callers that stop early never
                        // parse the remaining items.
                        yield return new TaskUniqueIDAndProjectPath() { UniqueID = predID, ProjectPath = predFilePath };
                    }
                }
            }
        }

        #endregion

        #region Finish Date Related
        /// <summary>
        /// Delegates to MSPTaskUtilities.AdjustTaskFinishDate and returns its result object
        /// unchanged.
        /// </summary>
        public static MSPTaskUtilities.AdjustTaskEndDateResult AdjustFinishDate(this MsPjMain.Task t, DateTime newFinish)
        {
            return MSPTaskUtilities.AdjustTaskFinishDate(t, newFinish); 
        }

        /// <summary>
        /// Applies AdjustFinishDate2 to each task in turn with the same target finish. Nothing is
        /// collected from the per-task calls, and an exception from one task stops the loop for the
        /// rest. A null collection does nothing.
        /// </summary>
        public static void AdjustFinishDates2(this MsPjMain.Tasks tsks, DateTime newFinish)
        {
            if (tsks == null)
            {
                return; 
            }

            foreach (MsPjMain.Task t in tsks)
            {
                t.AdjustFinishDate2(newFinish);
            }
        }

        /// <summary>
        /// Void wrapper around MSPTaskUtilities.AdjustTaskFinishDate2; unlike AdjustFinishDate it
        /// returns no result.
        /// </summary>
        public static void AdjustFinishDate2(this MsPjMain.Task t, DateTime newFinish)
        {
            MSPTaskUtilities.AdjustTaskFinishDate2(t, newFinish);
        }

        /// <summary>
        /// Hands the whole collection to MSPTaskUtilities.AdjustTasksFinishDates in one call.
        /// AdjustFinishDates2 instead loops here and calls the per-task variant.
        /// </summary>
        public static void AdjustFinishDates(this MsPjMain.Tasks tsks, DateTime newFinish)
        {
            MSPTaskUtilities.AdjustTasksFinishDates(tsks, newFinish);
        }
        #endregion

        #region Field Related

        /// <summary>
        /// Tests whether a field can be written by reading its current display text and writing
        /// that same text back through TrySetField2; the success of that write is the answer. The
        /// test is a real write of an unchanged value, so it passes through everything TrySetField2
        /// does on success. A null task is reported as not writable.
        /// </summary>
        public static bool IsFieldWritable(this MsPjMain.Task t, MsPjMain.PjField prjField)
        {
            if (t != null)
            {
                var val = t.GetField(prjField);
                return t.TrySetField2(prjField, val);
            }
            else
            {
                return false; 
            }
        }

        /// <summary>
        /// Decides from the duration's display text: the first letter found is taken as the start
        /// of the unit, and an e in either case marks an elapsed unit. For example, 5 edays or 2 ew
        /// give true, while 5 days or 3h give false. Text with no letters yields the default char
        /// and therefore false, and so does a null task.
        /// </summary>
        public static bool IsDurationElapsed(this MsPjMain.Task t)
        {
            if (t == null)
            {
                return false; 
            }

            // Only the first letter matters, so digits, spaces, decimal points and a trailing
            // question mark are all passed over before the unit is reached.
            var IndexOf_E = t.GetField(MsPjMain.PjField.pjTaskDuration).Where(c => char.IsLetter(c)).FirstOrDefault(); 

            if (IndexOf_E == 'e'||IndexOf_E == 'E')
            {
                return true;
            }
            else
            {
                return false; 
            }

        }

        /// <summary>
        /// Returns the task's Active flag, but a failed read counts as active rather than inactive.
        /// A task whose flag cannot be read is therefore kept by callers that filter out inactive
        /// tasks. A null task gives false.
        /// </summary>
        public static bool IsActive(this MsPjMain.Task t)
        {
            if (t == null)
            {
                return false; 
            }
            try
            {
                return t.Active;
            }
            catch(Exception e)
            {
                return true; 
            }
        }

        /// <summary>
        /// Delegates to MSPCalendarUtilities.GetTaskCalendar. A null task gives a null calendar
        /// without calling it.
        /// </summary>
        public static MsPjMain.Calendar TaskCalendar(this MsPjMain.Task t)
        {
            MsPjMain.Calendar tCal = null;
            if (t != null)
            {
                tCal = MSPCalendarUtilities.GetTaskCalendar(t);
            }

            return tCal;
        }

        /// <summary>
        /// Check to see if the passed on task has a record of a baseline. This is done by checking the start date. 
        /// 
        /// Baseline[N] is a seperate data structure than Baseline[0]. For example the Baseline 0 start date can be blank 
        ///     while the Baseline 1 has the days filled in. 
        /// </summary>
        /// <param name="t"></param>
        /// <returns></returns>
        public static bool HasBaseline(this MsPjMain.Task t, MsPjMain.PjBaselines bl = MsPjMain.PjBaselines.pjBaseline)
        {
            if (t == null)
            {
                return false; 
            }

            // Both dates must be present: a start without a finish, or a finish without a start,
            // counts as no baseline. The finish is read only after the start has been found.
            var blStart = t.GetBaselineStart(bl);
            if (!blStart.HasValue)
            {
                return false; 
            }

            // Reached only when the start exists, so a missing finish alone decides the answer
            // here.
            var blFinish = t.GetBaselineFinish(bl);
            if (!blFinish.HasValue)
            {
                return false; 
            }

            return true; 
        }
        /// <summary>
        /// Check to see if the passed on task has the Actual Start. 
        /// </summary>
        /// <param name="t"></param>
        /// <returns></returns>
        public static bool HasActualStart(this MsPjMain.Task t)
        {
            if (t != null)
            {
                // Both branches just mirror hasDate, so the answer is HasDate's digit test on the
                // Actual Start text.
                var hasDate = t.HasDate(MsPjMain.PjField.pjTaskActualStart);
                if (!hasDate)
                {
                    return false;
                }
                else
                {
                    return true;
                }
            }

            return false; 
        }
        /// <summary>
        /// Check to see if the passed on task has the Actual Finish. 
        /// </summary>
        /// <param name="t"></param>
        /// <returns></returns>
        public static bool HasActualFinish(this MsPjMain.Task t)
        {
            if (t != null)
            {
                // Same digit test as HasActualStart, applied to the Actual Finish text.
                var hasDate = t.HasDate(MsPjMain.PjField.pjTaskActualFinish);
                if (!hasDate)
                {
                    return false;
                }
                else
                {
                    return true;
                }
            }

            return false; 
        }
        /// <summary>
        /// Determines if the passed on field has a value that represents a valid date. This was created with the hope 
        /// that there would be a common parse function for dates in MSP, but that did not appear to be the case. 
        /// 
        /// The function checks to see if it has any digits in the passed on field value. 
        /// </summary>
        /// <param name="t"></param>
        /// <param name="fieldConst"></param>
        /// <returns></returns>
        public static bool HasDate(this MsPjMain.Task t, MsPjMain.PjField fieldConst)
        {
            if (t == null)
            {
                return false; 
            }

            // Works on the field's display text rather than a typed value. Blank or whitespace
            // text is no date, and otherwise the first digit found decides. Text such as NA
            // therefore gives false, a formatted date gives true because it contains digits, and
            // so does any other text that contains a digit.
            var fval = t.GetField(fieldConst);
            if (string.IsNullOrWhiteSpace(fval))
            {
                return false;
            }

            // The scan stops at the first digit, so long text that starts with a number returns
            // immediately.
            foreach (var e in fval)
            {
                if (Char.IsDigit(e))
                {
                    return true;
                }
            }

            return false;
        }
        #endregion

        #region Dependency Related

        /// <summary>
        /// TaskDependencies lists links in both directions, so predecessors are the links whose To
        /// side is this task. Both sides are compared through the helper's GetTaskUID rather than
        /// raw UniqueID, so tasks are matched the way the helper maps them. The helper is called
        /// once for t and once for each link, and neither t nor multiProjectHelper may be null.
        /// </summary>
        public static MsPjMain.TaskDependency[] PredecessorDependencies(this MsPjMain.Task t, IMSPIntegratedProjectHelper multiProjectHelper)
        {
            // The interop collection is copied to an array first so that LINQ can filter it.
            var tDeps = t.TaskDependencies.ToArray();
            var tUID = multiProjectHelper.GetTaskUID(t);
            return tDeps.Where(tDep =>
            {
                var toUID = multiProjectHelper.GetTaskUID(tDep.To);
                return toUID == tUID;
            }).ToArray();
        }

        /// <summary>
        /// Same filter using raw UniqueID values. Example: for a task with UID 7 and links 3 to 7
        /// and 7 to 9, only 3 to 7 is kept.
        /// </summary>
        public static MsPjMain.TaskDependency[] PredecessorDependencies(this MsPjMain.Task t)
        {
            return t.TaskDependencies.ToArray().Where(tDep => tDep.To.UniqueID == t.UniqueID).ToArray();
        }

        /// <summary>
        /// Mirror of the predecessor filter: a link belongs here when its From side maps to this
        /// task's UID under the helper.
        /// </summary>
        public static MsPjMain.TaskDependency[] SuccessorDependencies(this MsPjMain.Task t, IMSPIntegratedProjectHelper multiProjectHelper)
        {
            var tDeps = t.TaskDependencies.ToArray(); 
            var tUID = multiProjectHelper.GetTaskUID(t);
            return tDeps.Where(tDep =>
            {
                var fromUID = multiProjectHelper.GetTaskUID(tDep.From);
                return fromUID == tUID;
            }).ToArray();
        }

        /// <summary>
        /// Raw UniqueID version. With the links from the example above, task 7 keeps only 7 to 9.
        /// </summary>
        public static MsPjMain.TaskDependency[] SuccessorDependencies(this MsPjMain.Task t)
        {
            return t.TaskDependencies.ToArray().Where(tDep => tDep.From.UniqueID == t.UniqueID).ToArray();
        }

        /// <summary>
        /// Picks one of the four filters above from the direction and from whether a helper was
        /// supplied. Any direction other than Predecessor is treated as Successor. A null task
        /// gives an empty array.
        /// </summary>
        public static MsPjMain.TaskDependency[] Dependencies(this MsPjMain.Task t, MSPDependencyDirection depDir, IMSPIntegratedProjectHelper multiProjectHelper = null)
        {
            if (t == null)
            {
                return new MsPjMain.TaskDependency[0]; 
            }

            // Without a helper the raw UniqueID filters are used, so in a combined project the
            // results can differ from the helper-based ones.
            if (multiProjectHelper == null)
            {
                if (depDir == MSPDependencyDirection.Predecessor)
                {
                    return t.PredecessorDependencies();
                }
                else
                {
                    return t.SuccessorDependencies();
                }
            }
            else
            {
                if (depDir == MSPDependencyDirection.Predecessor)
                {
                    return t.PredecessorDependencies(multiProjectHelper);
                }
                else
                {
                    return t.SuccessorDependencies(multiProjectHelper);
                }
            }
        }
        #endregion

        #region Task Type Related
        /// <summary>
        /// A null definition means no type can match, so the answer is false. Otherwise the
        /// definition decides, including what happens with a null task.
        /// </summary>
        public static bool IsTaskType(this MsPjMain.Task t, MSPTaskTypeDefinition taskTypeDefinition)
        {
            return taskTypeDefinition != null && taskTypeDefinition.IsTaskType(t);
        }
        #endregion

        #region Current Filter Related

        /// <summary>
        /// Collects the tasks the current filter leaves visible by selecting everything in the
        /// active view and reading the selection's tasks. As a side effect this replaces the user's
        /// current selection. It only runs when IsActiveViewANormalTaskView says the view is a
        /// normal task view; otherwise, or when there is no active selection, the result is null
        /// rather than an empty collection.
        /// </summary>
        public static MsPjMain.Tasks TasksInCurrentFilter(this MsPjMain.Project prj)
        {
            MsPjMain.Tasks selectedTasks = null;
            if (prj.IsActiveViewANormalTaskView())
            {
                var mspApp = prj.GetApplication();
                // SelectAll covers the rows the view shows, which is why the resulting selection
                // stands for the filtered set.
                mspApp.SelectAll();

                if (mspApp.ActiveSelection != null)
                {
                    // The returned collection is the selection's own Tasks object, not a copy.
                    selectedTasks = mspApp.ActiveSelection.Tasks;
                }
            }

            return selectedTasks;
        }
        #endregion

        /// <summary>
        /// A task is considered "In Progress" if the Actual Start field has a date in it and the Actual Finish 
        /// does not have a date in it. 
        /// 
        /// The two extension functions need to be passed a field constant, this is because the function checks to see if that 
        /// field has a date with a digit. This is because the date fields have string values. 
        /// </summary>
        /// <param name="t"></param>
        /// <returns></returns>
        public static bool IsInProgress(this MsPjMain.Task t)
        {
            if (t == null)
            {
                return false; 
            }

            // Example: an Actual Start holding a date with an Actual Finish of NA gives true. Both
            // fields dated gives false. No Actual Start gives false whatever the finish says.
            if (t.HasActualStart() && 
                !t.HasActualFinish())
            {
                return true; 
            }

            return false;
        }

        /// <summary>
        /// Delegates to MSPTaskUtilities.GetExpectedResumeDate with the given status date and null
        /// as the third argument. A null task gives null without making the call.
        /// </summary>
        public static DateTime? ExpectedResume(this MsPjMain.Task t, DateTime statusDate)
        {
            DateTime? resumeDate = null; 
            if (t != null)
            {
                resumeDate = MSPTaskUtilities.GetExpectedResumeDate(t, statusDate, null);
            }

            return resumeDate; 
        }

        #region Native Split Related Functions

        /// <summary>
        /// Copies by enumeration into a list and then into an array, keeping the collection's
        /// order. A null collection gives an empty array. Unlike the Tasks version, no null entries
        /// are filtered out.
        /// </summary>
        public static MsPjMain.SplitPart[] ToArray(this MsPjMain.SplitParts splits)
        {
            var parts = new MsPjMain.SplitPart[0]; 
            if (splits != null)
            {
                var partsList = new List<MsPjMain.SplitPart>();  
                foreach(MsPjMain.SplitPart p in splits)
                {
                    partsList.Add(p); 
                }

                parts = partsList.ToArray(); 
            }

            return parts; 
        }

        #endregion

        #region Field Value Related Functions

        /// <summary>
        /// Reads a field through the typed interop property that matches the constant, so the
        /// caller gets that property's own value boxed as object, not the display text GetField
        /// returns. Constants with no case here go to the default branch, which reads GetField text
        /// and turns any failure into an empty string. The result type therefore depends on the
        /// branch, and callers must not assume a string. No branch checks t, so it must not be
        /// null.
        /// </summary>
        public static object GetFieldValue(this MsPjMain.Task t, MsPjMain.PjField field)
        {
            // Exceptions from the typed property reads are not caught; only the default branch has
            // a try.
            switch (field)
            {
                // Work and cost values come straight from their properties, unconverted, so their
                // units and types are whatever the interop properties expose.
                case MsPjMain.PjField.pjTaskWork:
                    return t.Work;
                case MsPjMain.PjField.pjTaskBaselineWork:
                    return t.BaselineWork;
                case MsPjMain.PjField.pjTaskActualWork:
                    return t.ActualWork;
                case MsPjMain.PjField.pjTaskWorkVariance:
                    return t.WorkVariance;
                case MsPjMain.PjField.pjTaskRemainingWork:
                    return t.RemainingWork;
                case MsPjMain.PjField.pjTaskCost:
                    return t.Cost;
                case MsPjMain.PjField.pjTaskBaselineCost:
                    return t.BaselineCost;
                case MsPjMain.PjField.pjTaskActualCost:
                    return t.ActualCost;
                case MsPjMain.PjField.pjTaskFixedCost:
                    return t.FixedCost;
                case MsPjMain.PjField.pjTaskCostVariance:
                    return t.CostVariance;
                case MsPjMain.PjField.pjTaskRemainingCost:
                    return t.RemainingCost;
                case MsPjMain.PjField.pjTaskBCWP:
                    return t.BCWP;
                case MsPjMain.PjField.pjTaskBCWS:
                    return t.BCWS;
                case MsPjMain.PjField.pjTaskSV:
                    return t.SV;
                case MsPjMain.PjField.pjTaskName:
                    return t.Name;
                case MsPjMain.PjField.pjTaskNotes:
                    return t.Notes;
                case MsPjMain.PjField.pjTaskWBS:
                    return t.WBS;
                case MsPjMain.PjField.pjTaskConstraintType:
                    return t.ConstraintType;
                case MsPjMain.PjField.pjTaskConstraintDate:
                    return t.ConstraintDate;
                case MsPjMain.PjField.pjTaskCritical:
                    return t.Critical;
                // Some constants and properties are spelled differently, so a search by name
                // misses them: LevelDelay reads LevelingDelay, UniquePredecessors reads
                // UniqueIDPredecessors, ParentTask reads OutlineParent, HyperlinkHref reads
                // HyperlinkHREF, SubprojectReadOnly reads SubProjectReadOnly, LevelCanSplit reads
                // LevelingCanSplit and LevelAssignments reads LevelIndividualAssignments.
                case MsPjMain.PjField.pjTaskLevelDelay:
                    return t.LevelingDelay;
                case MsPjMain.PjField.pjTaskFreeSlack:
                    return t.FreeSlack;
                case MsPjMain.PjField.pjTaskTotalSlack:
                    return t.TotalSlack;
                // ID is the task's row position in its project and shifts when tasks are inserted
                // or deleted, unlike UniqueID further down.
                case MsPjMain.PjField.pjTaskID:
                    return t.ID;
                case MsPjMain.PjField.pjTaskMilestone:
                    return t.Milestone;
                case MsPjMain.PjField.pjTaskPriority:
                    return t.Priority;
                case MsPjMain.PjField.pjTaskSubproject:
                    return t.Subproject;
                case MsPjMain.PjField.pjTaskBaselineDuration:
                    return t.BaselineDuration;
                case MsPjMain.PjField.pjTaskActualDuration:
                    return t.ActualDuration;
                case MsPjMain.PjField.pjTaskDuration:
                    return t.Duration;
                case MsPjMain.PjField.pjTaskDurationVariance:
                    return t.DurationVariance;
                case MsPjMain.PjField.pjTaskRemainingDuration:
                    return t.RemainingDuration;
                case MsPjMain.PjField.pjTaskPercentComplete:
                    return t.PercentComplete;
                case MsPjMain.PjField.pjTaskPercentWorkComplete:
                    return t.PercentWorkComplete;
                case MsPjMain.PjField.pjTaskFixedDuration:
                    return t.FixedDuration;
                case MsPjMain.PjField.pjTaskStart:
                    return t.Start;
                case MsPjMain.PjField.pjTaskFinish:
                    return t.Finish;
                case MsPjMain.PjField.pjTaskEarlyStart:
                    return t.EarlyStart;
                case MsPjMain.PjField.pjTaskEarlyFinish:
                    return t.EarlyFinish;
                case MsPjMain.PjField.pjTaskLateStart:
                    return t.LateStart;
                case MsPjMain.PjField.pjTaskLateFinish:
                    return t.LateFinish;
                case MsPjMain.PjField.pjTaskActualStart:
                    return t.ActualStart;
                case MsPjMain.PjField.pjTaskActualFinish:
                    return t.ActualFinish;
                case MsPjMain.PjField.pjTaskBaselineStart:
                    return t.BaselineStart;
                case MsPjMain.PjField.pjTaskBaselineFinish:
                    return t.BaselineFinish;
                case MsPjMain.PjField.pjTaskStartVariance:
                    return t.StartVariance;
                case MsPjMain.PjField.pjTaskFinishVariance:
                    return t.FinishVariance;
                // Predecessors and Successors give the ID-based link text. The UniquePredecessors
                // and UniqueSuccessors cases further down give the UniqueID-based text that
                // GetExternalLinks parses.
                case MsPjMain.PjField.pjTaskPredecessors:
                    return t.Predecessors;
                case MsPjMain.PjField.pjTaskSuccessors:
                    return t.Successors;
                case MsPjMain.PjField.pjTaskResourceNames:
                    return t.ResourceNames;
                case MsPjMain.PjField.pjTaskResourceInitials:
                    return t.ResourceInitials;
                // Text1 to Text5 are interleaved with Start1 to Finish5 here, while Text6 onward
                // appears in later blocks. The order of the cases does not matter, because C#
                // rejects a duplicate case label, so each constant can appear only once.
                case MsPjMain.PjField.pjTaskText1:
                    return t.Text1;
                case MsPjMain.PjField.pjTaskStart1:
                    return t.Start1;
                case MsPjMain.PjField.pjTaskFinish1:
                    return t.Finish1;
                case MsPjMain.PjField.pjTaskText2:
                    return t.Text2;
                case MsPjMain.PjField.pjTaskStart2:
                    return t.Start2;
                case MsPjMain.PjField.pjTaskFinish2:
                    return t.Finish2;
                case MsPjMain.PjField.pjTaskText3:
                    return t.Text3;
                case MsPjMain.PjField.pjTaskStart3:
                    return t.Start3;
                case MsPjMain.PjField.pjTaskFinish3:
                    return t.Finish3;
                case MsPjMain.PjField.pjTaskText4:
                    return t.Text4;
                case MsPjMain.PjField.pjTaskStart4:
                    return t.Start4;
                case MsPjMain.PjField.pjTaskFinish4:
                    return t.Finish4;
                case MsPjMain.PjField.pjTaskText5:
                    return t.Text5;
                case MsPjMain.PjField.pjTaskStart5:
                    return t.Start5;
                case MsPjMain.PjField.pjTaskFinish5:
                    return t.Finish5;
                case MsPjMain.PjField.pjTaskText6:
                    return t.Text6;
                case MsPjMain.PjField.pjTaskText7:
                    return t.Text7;
                case MsPjMain.PjField.pjTaskText8:
                    return t.Text8;
                case MsPjMain.PjField.pjTaskText9:
                    return t.Text9;
                case MsPjMain.PjField.pjTaskText10:
                    return t.Text10;
                case MsPjMain.PjField.pjTaskMarked:
                    return t.Marked;
                case MsPjMain.PjField.pjTaskFlag1:
                    return t.Flag1;
                case MsPjMain.PjField.pjTaskFlag2:
                    return t.Flag2;
                case MsPjMain.PjField.pjTaskFlag3:
                    return t.Flag3;
                case MsPjMain.PjField.pjTaskFlag4:
                    return t.Flag4;
                case MsPjMain.PjField.pjTaskFlag5:
                    return t.Flag5;
                case MsPjMain.PjField.pjTaskFlag6:
                    return t.Flag6;
                case MsPjMain.PjField.pjTaskFlag7:
                    return t.Flag7;
                case MsPjMain.PjField.pjTaskFlag8:
                    return t.Flag8;
                case MsPjMain.PjField.pjTaskFlag9:
                    return t.Flag9;
                case MsPjMain.PjField.pjTaskFlag10:
                    return t.Flag10;
                case MsPjMain.PjField.pjTaskRollup:
                    return t.Rollup;
                case MsPjMain.PjField.pjTaskCV:
                    return t.CV;
                // Project is the owning project's name, the same value ProjectWithoutExtension
                // strips.
                case MsPjMain.PjField.pjTaskProject:
                    return t.Project;
                case MsPjMain.PjField.pjTaskOutlineLevel:
                    return t.OutlineLevel;
                // This is the raw UniqueID, not mapped through an integrated-project helper;
                // GetSourceUID can reduce it to the source value.
                case MsPjMain.PjField.pjTaskUniqueID:
                    return t.UniqueID;
                case MsPjMain.PjField.pjTaskNumber1:
                    return t.Number1;
                case MsPjMain.PjField.pjTaskNumber2:
                    return t.Number2;
                case MsPjMain.PjField.pjTaskNumber3:
                    return t.Number3;
                case MsPjMain.PjField.pjTaskNumber4:
                    return t.Number4;
                case MsPjMain.PjField.pjTaskNumber5:
                    return t.Number5;
                case MsPjMain.PjField.pjTaskSummary:
                    return t.Summary;
                case MsPjMain.PjField.pjTaskCreated:
                    return t.Created;
                case MsPjMain.PjField.pjTaskUniquePredecessors:
                    return t.UniqueIDPredecessors;
                case MsPjMain.PjField.pjTaskUniqueSuccessors:
                    return t.UniqueIDSuccessors;
                case MsPjMain.PjField.pjTaskObjects:
                    return t.Objects;
                case MsPjMain.PjField.pjTaskLinkedFields:
                    return t.LinkedFields;
                case MsPjMain.PjField.pjTaskResume:
                    return t.Resume;
                case MsPjMain.PjField.pjTaskStop:
                    return t.Stop;
                case MsPjMain.PjField.pjTaskResumeNoEarlierThan:
                    return t.ResumeNoEarlierThan;
                case MsPjMain.PjField.pjTaskOutlineNumber:
                    return t.OutlineNumber;
                case MsPjMain.PjField.pjTaskDuration1:
                    return t.Duration1;
                case MsPjMain.PjField.pjTaskDuration2:
                    return t.Duration2;
                case MsPjMain.PjField.pjTaskDuration3:
                    return t.Duration3;
                case MsPjMain.PjField.pjTaskCost1:
                    return t.Cost1;
                case MsPjMain.PjField.pjTaskCost2:
                    return t.Cost2;
                case MsPjMain.PjField.pjTaskCost3:
                    return t.Cost3;
                case MsPjMain.PjField.pjTaskHideBar:
                    return t.HideBar;
                case MsPjMain.PjField.pjTaskConfirmed:
                    return t.Confirmed;
                case MsPjMain.PjField.pjTaskUpdateNeeded:
                    return t.UpdateNeeded;
                case MsPjMain.PjField.pjTaskContact:
                    return t.Contact;
                case MsPjMain.PjField.pjTaskResourceGroup:
                    return t.ResourceGroup;
                case MsPjMain.PjField.pjTaskACWP:
                    return t.ACWP;
                case MsPjMain.PjField.pjTaskType:
                    return t.Type;
                case MsPjMain.PjField.pjTaskRecurring:
                    return t.Recurring;
                case MsPjMain.PjField.pjTaskEffortDriven:
                    return t.EffortDriven;
                // pjTaskParentTask maps to OutlineParent, so this case returns the parent Task
                // object itself rather than a number or text.
                case MsPjMain.PjField.pjTaskParentTask:
                    return t.OutlineParent;
                case MsPjMain.PjField.pjTaskOvertimeWork:
                    return t.OvertimeWork;
                case MsPjMain.PjField.pjTaskActualOvertimeWork:
                    return t.ActualOvertimeWork;
                case MsPjMain.PjField.pjTaskRemainingOvertimeWork:
                    return t.RemainingOvertimeWork;
                case MsPjMain.PjField.pjTaskRegularWork:
                    return t.RegularWork;
                case MsPjMain.PjField.pjTaskOvertimeCost:
                    return t.OvertimeCost;
                case MsPjMain.PjField.pjTaskActualOvertimeCost:
                    return t.ActualOvertimeCost;
                case MsPjMain.PjField.pjTaskRemainingOvertimeCost:
                    return t.RemainingOvertimeCost;
                case MsPjMain.PjField.pjTaskFixedCostAccrual:
                    return t.FixedCostAccrual;
                case MsPjMain.PjField.pjTaskHyperlink:
                    return t.Hyperlink;
                case MsPjMain.PjField.pjTaskHyperlinkAddress:
                    return t.HyperlinkAddress;
                case MsPjMain.PjField.pjTaskHyperlinkSubAddress:
                    return t.HyperlinkSubAddress;
                case MsPjMain.PjField.pjTaskHyperlinkHref:
                    return t.HyperlinkHREF;
                case MsPjMain.PjField.pjTaskOverallocated:
                    return t.Overallocated;
                case MsPjMain.PjField.pjTaskExternalTask:
                    return t.ExternalTask;
                case MsPjMain.PjField.pjTaskSubprojectReadOnly:
                    return t.SubProjectReadOnly;
                case MsPjMain.PjField.pjTaskResponsePending:
                    return t.ResponsePending;
                case MsPjMain.PjField.pjTaskTeamStatusPending:
                    return t.TeamStatusPending;
                case MsPjMain.PjField.pjTaskLevelCanSplit:
                    return t.LevelingCanSplit;
                case MsPjMain.PjField.pjTaskLevelAssignments:
                    return t.LevelIndividualAssignments;
                case MsPjMain.PjField.pjTaskCost4:
                    return t.Cost4;
                case MsPjMain.PjField.pjTaskCost5:
                    return t.Cost5;
                case MsPjMain.PjField.pjTaskCost6:
                    return t.Cost6;
                case MsPjMain.PjField.pjTaskCost7:
                    return t.Cost7;
                case MsPjMain.PjField.pjTaskCost8:
                    return t.Cost8;
                case MsPjMain.PjField.pjTaskCost9:
                    return t.Cost9;
                case MsPjMain.PjField.pjTaskCost10:
                    return t.Cost10;
                case MsPjMain.PjField.pjTaskDate1:
                    return t.Date1;
                case MsPjMain.PjField.pjTaskDate2:
                    return t.Date2;
                case MsPjMain.PjField.pjTaskDate3:
                    return t.Date3;
                case MsPjMain.PjField.pjTaskDate4:
                    return t.Date4;
                case MsPjMain.PjField.pjTaskDate5:
                    return t.Date5;
                case MsPjMain.PjField.pjTaskDate6:
                    return t.Date6;
                case MsPjMain.PjField.pjTaskDate7:
                    return t.Date7;
                case MsPjMain.PjField.pjTaskDate8:
                    return t.Date8;
                case MsPjMain.PjField.pjTaskDate9:
                    return t.Date9;
                case MsPjMain.PjField.pjTaskDate10:
                    return t.Date10;
                case MsPjMain.PjField.pjTaskDuration4:
                    return t.Duration4;
                case MsPjMain.PjField.pjTaskDuration5:
                    return t.Duration5;
                case MsPjMain.PjField.pjTaskDuration6:
                    return t.Duration6;
                case MsPjMain.PjField.pjTaskDuration7:
                    return t.Duration7;
                case MsPjMain.PjField.pjTaskDuration8:
                    return t.Duration8;
                case MsPjMain.PjField.pjTaskDuration9:
                    return t.Duration9;
                case MsPjMain.PjField.pjTaskDuration10:
                    return t.Duration10;
                case MsPjMain.PjField.pjTaskStart6:
                    return t.Start6;
                case MsPjMain.PjField.pjTaskFinish6:
                    return t.Finish6;
                case MsPjMain.PjField.pjTaskStart7:
                    return t.Start7;
                case MsPjMain.PjField.pjTaskFinish7:
                    return t.Finish7;
                case MsPjMain.PjField.pjTaskStart8:
                    return t.Start8;
                case MsPjMain.PjField.pjTaskFinish8:
                    return t.Finish8;
                case MsPjMain.PjField.pjTaskStart9:
                    return t.Start9;
                case MsPjMain.PjField.pjTaskFinish9:
                    return t.Finish9;
                case MsPjMain.PjField.pjTaskStart10:
                    return t.Start10;
                case MsPjMain.PjField.pjTaskFinish10:
                    return t.Finish10;
                case MsPjMain.PjField.pjTaskFlag11:
                    return t.Flag11;
                case MsPjMain.PjField.pjTaskFlag12:
                    return t.Flag12;
                case MsPjMain.PjField.pjTaskFlag13:
                    return t.Flag13;
                case MsPjMain.PjField.pjTaskFlag14:
                    return t.Flag14;
                case MsPjMain.PjField.pjTaskFlag15:
                    return t.Flag15;
                case MsPjMain.PjField.pjTaskFlag16:
                    return t.Flag16;
                case MsPjMain.PjField.pjTaskFlag17:
                    return t.Flag17;
                case MsPjMain.PjField.pjTaskFlag18:
                    return t.Flag18;
                case MsPjMain.PjField.pjTaskFlag19:
                    return t.Flag19;
                case MsPjMain.PjField.pjTaskFlag20:
                    return t.Flag20;
                case MsPjMain.PjField.pjTaskNumber6:
                    return t.Number6;
                case MsPjMain.PjField.pjTaskNumber7:
                    return t.Number7;
                case MsPjMain.PjField.pjTaskNumber8:
                    return t.Number8;
                case MsPjMain.PjField.pjTaskNumber9:
                    return t.Number9;
                case MsPjMain.PjField.pjTaskNumber10:
                    return t.Number10;
                case MsPjMain.PjField.pjTaskNumber11:
                    return t.Number11;
                case MsPjMain.PjField.pjTaskNumber12:
                    return t.Number12;
                case MsPjMain.PjField.pjTaskNumber13:
                    return t.Number13;
                case MsPjMain.PjField.pjTaskNumber14:
                    return t.Number14;
                case MsPjMain.PjField.pjTaskNumber15:
                    return t.Number15;
                case MsPjMain.PjField.pjTaskNumber16:
                    return t.Number16;
                case MsPjMain.PjField.pjTaskNumber17:
                    return t.Number17;
                case MsPjMain.PjField.pjTaskNumber18:
                    return t.Number18;
                case MsPjMain.PjField.pjTaskNumber19:
                    return t.Number19;
                case MsPjMain.PjField.pjTaskNumber20:
                    return t.Number20;
                case MsPjMain.PjField.pjTaskText11:
                    return t.Text11;
                case MsPjMain.PjField.pjTaskText12:
                    return t.Text12;
                case MsPjMain.PjField.pjTaskText13:
                    return t.Text13;
                case MsPjMain.PjField.pjTaskText14:
                    return t.Text14;
                case MsPjMain.PjField.pjTaskText15:
                    return t.Text15;
                case MsPjMain.PjField.pjTaskText16:
                    return t.Text16;
                case MsPjMain.PjField.pjTaskText17:
                    return t.Text17;
                case MsPjMain.PjField.pjTaskText18:
                    return t.Text18;
                case MsPjMain.PjField.pjTaskText19:
                    return t.Text19;
                case MsPjMain.PjField.pjTaskText20:
                    return t.Text20;
                case MsPjMain.PjField.pjTaskText21:
                    return t.Text21;
                case MsPjMain.PjField.pjTaskText22:
                    return t.Text22;
                case MsPjMain.PjField.pjTaskText23:
                    return t.Text23;
                case MsPjMain.PjField.pjTaskText24:
                    return t.Text24;
                case MsPjMain.PjField.pjTaskText25:
                    return t.Text25;
                case MsPjMain.PjField.pjTaskText26:
                    return t.Text26;
                case MsPjMain.PjField.pjTaskText27:
                    return t.Text27;
                case MsPjMain.PjField.pjTaskText28:
                    return t.Text28;
                case MsPjMain.PjField.pjTaskText29:
                    return t.Text29;
                case MsPjMain.PjField.pjTaskText30:
                    return t.Text30;
                case MsPjMain.PjField.pjTaskResourcePhonetics:
                    return t.ResourcePhonetics;
                case MsPjMain.PjField.pjTaskIndex:
                    return t.Index;
                case MsPjMain.PjField.pjTaskPreleveledStart:
                    return t.PreleveledStart;
                case MsPjMain.PjField.pjTaskPreleveledFinish:
                    return t.PreleveledFinish;
                case MsPjMain.PjField.pjTaskEstimated:
                    return t.Estimated;
                case MsPjMain.PjField.pjTaskIgnoreResourceCalendar:
                    return t.IgnoreResourceCalendar;
                case MsPjMain.PjField.pjTaskCalendar:
                    return t.Calendar;
                case MsPjMain.PjField.pjTaskDuration1Estimated:
                    return t.Duration1Estimated;
                case MsPjMain.PjField.pjTaskDuration2Estimated:
                    return t.Duration2Estimated;
                case MsPjMain.PjField.pjTaskDuration3Estimated:
                    return t.Duration3Estimated;
                case MsPjMain.PjField.pjTaskDuration4Estimated:
                    return t.Duration4Estimated;
                case MsPjMain.PjField.pjTaskDuration5Estimated:
                    return t.Duration5Estimated;
                case MsPjMain.PjField.pjTaskDuration6Estimated:
                    return t.Duration6Estimated;
                case MsPjMain.PjField.pjTaskDuration7Estimated:
                    return t.Duration7Estimated;
                case MsPjMain.PjField.pjTaskDuration8Estimated:
                    return t.Duration8Estimated;
                case MsPjMain.PjField.pjTaskDuration9Estimated:
                    return t.Duration9Estimated;
                case MsPjMain.PjField.pjTaskDuration10Estimated:
                    return t.Duration10Estimated;
                case MsPjMain.PjField.pjTaskBaselineDurationEstimated:
                    return t.BaselineDurationEstimated;
                case MsPjMain.PjField.pjTaskOutlineCode1:
                    return t.OutlineCode1;
                case MsPjMain.PjField.pjTaskOutlineCode2:
                    return t.OutlineCode2;
                case MsPjMain.PjField.pjTaskOutlineCode3:
                    return t.OutlineCode3;
                case MsPjMain.PjField.pjTaskOutlineCode4:
                    return t.OutlineCode4;
                case MsPjMain.PjField.pjTaskOutlineCode5:
                    return t.OutlineCode5;
                case MsPjMain.PjField.pjTaskOutlineCode6:
                    return t.OutlineCode6;
                case MsPjMain.PjField.pjTaskOutlineCode7:
                    return t.OutlineCode7;
                case MsPjMain.PjField.pjTaskOutlineCode8:
                    return t.OutlineCode8;
                case MsPjMain.PjField.pjTaskOutlineCode9:
                    return t.OutlineCode9;
                case MsPjMain.PjField.pjTaskOutlineCode10:
                    return t.OutlineCode10;
                case MsPjMain.PjField.pjTaskDeadline:
                    return t.Deadline;
                case MsPjMain.PjField.pjTaskStartSlack:
                    return t.StartSlack;
                case MsPjMain.PjField.pjTaskFinishSlack:
                    return t.FinishSlack;
                case MsPjMain.PjField.pjTaskVAC:
                    return t.VAC;
                case MsPjMain.PjField.pjTaskGroupBySummary:
                    return t.GroupBySummary;
                case MsPjMain.PjField.pjTaskWBSPredecessors:
                    return t.WBSPredecessors;
                case MsPjMain.PjField.pjTaskWBSSuccessors:
                    return t.WBSSuccessors;
                case MsPjMain.PjField.pjTaskHyperlinkScreenTip:
                    return t.HyperlinkScreenTip;
                // Baseline1 to Baseline10 each get five cases here (Start, Finish, Cost, Work,
                // Duration), while the plain Baseline values are mapped near the top. HasBaseline
                // and the GetBaseline methods at the end read baselines through MSPTaskUtilities
                // instead.
                case MsPjMain.PjField.pjTaskBaseline1Start:
                    return t.Baseline1Start;
                case MsPjMain.PjField.pjTaskBaseline1Finish:
                    return t.Baseline1Finish;
                case MsPjMain.PjField.pjTaskBaseline1Cost:
                    return t.Baseline1Cost;
                case MsPjMain.PjField.pjTaskBaseline1Work:
                    return t.Baseline1Work;
                case MsPjMain.PjField.pjTaskBaseline1Duration:
                    return t.Baseline1Duration;
                case MsPjMain.PjField.pjTaskBaseline2Start:
                    return t.Baseline2Start;
                case MsPjMain.PjField.pjTaskBaseline2Finish:
                    return t.Baseline2Finish;
                case MsPjMain.PjField.pjTaskBaseline2Cost:
                    return t.Baseline2Cost;
                case MsPjMain.PjField.pjTaskBaseline2Work:
                    return t.Baseline2Work;
                case MsPjMain.PjField.pjTaskBaseline2Duration:
                    return t.Baseline2Duration;
                case MsPjMain.PjField.pjTaskBaseline3Start:
                    return t.Baseline3Start;
                case MsPjMain.PjField.pjTaskBaseline3Finish:
                    return t.Baseline3Finish;
                case MsPjMain.PjField.pjTaskBaseline3Cost:
                    return t.Baseline3Cost;
                case MsPjMain.PjField.pjTaskBaseline3Work:
                    return t.Baseline3Work;
                case MsPjMain.PjField.pjTaskBaseline3Duration:
                    return t.Baseline3Duration;
                case MsPjMain.PjField.pjTaskBaseline4Start:
                    return t.Baseline4Start;
                case MsPjMain.PjField.pjTaskBaseline4Finish:
                    return t.Baseline4Finish;
                case MsPjMain.PjField.pjTaskBaseline4Cost:
                    return t.Baseline4Cost;
                case MsPjMain.PjField.pjTaskBaseline4Work:
                    return t.Baseline4Work;
                case MsPjMain.PjField.pjTaskBaseline4Duration:
                    return t.Baseline4Duration;
                case MsPjMain.PjField.pjTaskBaseline5Start:
                    return t.Baseline5Start;
                case MsPjMain.PjField.pjTaskBaseline5Finish:
                    return t.Baseline5Finish;
                case MsPjMain.PjField.pjTaskBaseline5Cost:
                    return t.Baseline5Cost;
                case MsPjMain.PjField.pjTaskBaseline5Work:
                    return t.Baseline5Work;
                case MsPjMain.PjField.pjTaskBaseline5Duration:
                    return t.Baseline5Duration;
                case MsPjMain.PjField.pjTaskCPI:
                    return t.CPI;
                case MsPjMain.PjField.pjTaskSPI:
                    return t.SPI;
                case MsPjMain.PjField.pjTaskCVPercent:
                    return t.CVPercent;
                case MsPjMain.PjField.pjTaskSVPercent:
                    return t.SVPercent;
                case MsPjMain.PjField.pjTaskEAC:
                    return t.EAC;
                case MsPjMain.PjField.pjTaskTCPI:
                    return t.TCPI;
                case MsPjMain.PjField.pjTaskStatus:
                    return t.Status;
                case MsPjMain.PjField.pjTaskBaseline6Start:
                    return t.Baseline6Start;
                case MsPjMain.PjField.pjTaskBaseline6Finish:
                    return t.Baseline6Finish;
                case MsPjMain.PjField.pjTaskBaseline6Cost:
                    return t.Baseline6Cost;
                case MsPjMain.PjField.pjTaskBaseline6Work:
                    return t.Baseline6Work;
                case MsPjMain.PjField.pjTaskBaseline6Duration:
                    return t.Baseline6Duration;
                case MsPjMain.PjField.pjTaskBaseline7Start:
                    return t.Baseline7Start;
                case MsPjMain.PjField.pjTaskBaseline7Finish:
                    return t.Baseline7Finish;
                case MsPjMain.PjField.pjTaskBaseline7Cost:
                    return t.Baseline7Cost;
                case MsPjMain.PjField.pjTaskBaseline7Work:
                    return t.Baseline7Work;
                case MsPjMain.PjField.pjTaskBaseline7Duration:
                    return t.Baseline7Duration;
                case MsPjMain.PjField.pjTaskBaseline8Start:
                    return t.Baseline8Start;
                case MsPjMain.PjField.pjTaskBaseline8Finish:
                    return t.Baseline8Finish;
                case MsPjMain.PjField.pjTaskBaseline8Cost:
                    return t.Baseline8Cost;
                case MsPjMain.PjField.pjTaskBaseline8Work:
                    return t.Baseline8Work;
                case MsPjMain.PjField.pjTaskBaseline8Duration:
                    return t.Baseline8Duration;
                case MsPjMain.PjField.pjTaskBaseline9Start:
                    return t.Baseline9Start;
                case MsPjMain.PjField.pjTaskBaseline9Finish:
                    return t.Baseline9Finish;
                case MsPjMain.PjField.pjTaskBaseline9Cost:
                    return t.Baseline9Cost;
                case MsPjMain.PjField.pjTaskBaseline9Work:
                    return t.Baseline9Work;
                case MsPjMain.PjField.pjTaskBaseline9Duration:
                    return t.Baseline9Duration;
                case MsPjMain.PjField.pjTaskBaseline10Start:
                    return t.Baseline10Start;
                case MsPjMain.PjField.pjTaskBaseline10Finish:
                    return t.Baseline10Finish;
                case MsPjMain.PjField.pjTaskBaseline10Cost:
                    return t.Baseline10Cost;
                case MsPjMain.PjField.pjTaskBaseline10Work:
                    return t.Baseline10Work;
                case MsPjMain.PjField.pjTaskBaseline10Duration:
                    return t.Baseline10Duration;
                case MsPjMain.PjField.pjTaskEnterpriseCost1:
                    return t.EnterpriseCost1;
                case MsPjMain.PjField.pjTaskEnterpriseCost2:
                    return t.EnterpriseCost2;
                case MsPjMain.PjField.pjTaskEnterpriseCost3:
                    return t.EnterpriseCost3;
                case MsPjMain.PjField.pjTaskEnterpriseCost4:
                    return t.EnterpriseCost4;
                case MsPjMain.PjField.pjTaskEnterpriseCost5:
                    return t.EnterpriseCost5;
                case MsPjMain.PjField.pjTaskEnterpriseCost6:
                    return t.EnterpriseCost6;
                case MsPjMain.PjField.pjTaskEnterpriseCost7:
                    return t.EnterpriseCost7;
                case MsPjMain.PjField.pjTaskEnterpriseCost8:
                    return t.EnterpriseCost8;
                case MsPjMain.PjField.pjTaskEnterpriseCost9:
                    return t.EnterpriseCost9;
                case MsPjMain.PjField.pjTaskEnterpriseCost10:
                    return t.EnterpriseCost10;
                case MsPjMain.PjField.pjTaskEnterpriseDate1:
                    return t.EnterpriseDate1;
                case MsPjMain.PjField.pjTaskEnterpriseDate2:
                    return t.EnterpriseDate2;
                case MsPjMain.PjField.pjTaskEnterpriseDate3:
                    return t.EnterpriseDate3;
                case MsPjMain.PjField.pjTaskEnterpriseDate4:
                    return t.EnterpriseDate4;
                case MsPjMain.PjField.pjTaskEnterpriseDate5:
                    return t.EnterpriseDate5;
                case MsPjMain.PjField.pjTaskEnterpriseDate6:
                    return t.EnterpriseDate6;
                case MsPjMain.PjField.pjTaskEnterpriseDate7:
                    return t.EnterpriseDate7;
                case MsPjMain.PjField.pjTaskEnterpriseDate8:
                    return t.EnterpriseDate8;
                case MsPjMain.PjField.pjTaskEnterpriseDate9:
                    return t.EnterpriseDate9;
                case MsPjMain.PjField.pjTaskEnterpriseDate10:
                    return t.EnterpriseDate10;
                case MsPjMain.PjField.pjTaskEnterpriseDate11:
                    return t.EnterpriseDate11;
                case MsPjMain.PjField.pjTaskEnterpriseDate12:
                    return t.EnterpriseDate12;
                case MsPjMain.PjField.pjTaskEnterpriseDate13:
                    return t.EnterpriseDate13;
                case MsPjMain.PjField.pjTaskEnterpriseDate14:
                    return t.EnterpriseDate14;
                case MsPjMain.PjField.pjTaskEnterpriseDate15:
                    return t.EnterpriseDate15;
                case MsPjMain.PjField.pjTaskEnterpriseDate16:
                    return t.EnterpriseDate16;
                case MsPjMain.PjField.pjTaskEnterpriseDate17:
                    return t.EnterpriseDate17;
                case MsPjMain.PjField.pjTaskEnterpriseDate18:
                    return t.EnterpriseDate18;
                case MsPjMain.PjField.pjTaskEnterpriseDate19:
                    return t.EnterpriseDate19;
                case MsPjMain.PjField.pjTaskEnterpriseDate20:
                    return t.EnterpriseDate20;
                case MsPjMain.PjField.pjTaskEnterpriseDate21:
                    return t.EnterpriseDate21;
                case MsPjMain.PjField.pjTaskEnterpriseDate22:
                    return t.EnterpriseDate22;
                case MsPjMain.PjField.pjTaskEnterpriseDate23:
                    return t.EnterpriseDate23;
                case MsPjMain.PjField.pjTaskEnterpriseDate24:
                    return t.EnterpriseDate24;
                case MsPjMain.PjField.pjTaskEnterpriseDate25:
                    return t.EnterpriseDate25;
                case MsPjMain.PjField.pjTaskEnterpriseDate26:
                    return t.EnterpriseDate26;
                case MsPjMain.PjField.pjTaskEnterpriseDate27:
                    return t.EnterpriseDate27;
                case MsPjMain.PjField.pjTaskEnterpriseDate28:
                    return t.EnterpriseDate28;
                case MsPjMain.PjField.pjTaskEnterpriseDate29:
                    return t.EnterpriseDate29;
                case MsPjMain.PjField.pjTaskEnterpriseDate30:
                    return t.EnterpriseDate30;
                case MsPjMain.PjField.pjTaskEnterpriseDuration1:
                    return t.EnterpriseDuration1;
                case MsPjMain.PjField.pjTaskEnterpriseDuration2:
                    return t.EnterpriseDuration2;
                case MsPjMain.PjField.pjTaskEnterpriseDuration3:
                    return t.EnterpriseDuration3;
                case MsPjMain.PjField.pjTaskEnterpriseDuration4:
                    return t.EnterpriseDuration4;
                case MsPjMain.PjField.pjTaskEnterpriseDuration5:
                    return t.EnterpriseDuration5;
                case MsPjMain.PjField.pjTaskEnterpriseDuration6:
                    return t.EnterpriseDuration6;
                case MsPjMain.PjField.pjTaskEnterpriseDuration7:
                    return t.EnterpriseDuration7;
                case MsPjMain.PjField.pjTaskEnterpriseDuration8:
                    return t.EnterpriseDuration8;
                case MsPjMain.PjField.pjTaskEnterpriseDuration9:
                    return t.EnterpriseDuration9;
                case MsPjMain.PjField.pjTaskEnterpriseDuration10:
                    return t.EnterpriseDuration10;
                case MsPjMain.PjField.pjTaskEnterpriseFlag1:
                    return t.EnterpriseFlag1;
                case MsPjMain.PjField.pjTaskEnterpriseFlag2:
                    return t.EnterpriseFlag2;
                case MsPjMain.PjField.pjTaskEnterpriseFlag3:
                    return t.EnterpriseFlag3;
                case MsPjMain.PjField.pjTaskEnterpriseFlag4:
                    return t.EnterpriseFlag4;
                case MsPjMain.PjField.pjTaskEnterpriseFlag5:
                    return t.EnterpriseFlag5;
                case MsPjMain.PjField.pjTaskEnterpriseFlag6:
                    return t.EnterpriseFlag6;
                case MsPjMain.PjField.pjTaskEnterpriseFlag7:
                    return t.EnterpriseFlag7;
                case MsPjMain.PjField.pjTaskEnterpriseFlag8:
                    return t.EnterpriseFlag8;
                case MsPjMain.PjField.pjTaskEnterpriseFlag9:
                    return t.EnterpriseFlag9;
                case MsPjMain.PjField.pjTaskEnterpriseFlag10:
                    return t.EnterpriseFlag10;
                case MsPjMain.PjField.pjTaskEnterpriseFlag11:
                    return t.EnterpriseFlag11;
                case MsPjMain.PjField.pjTaskEnterpriseFlag12:
                    return t.EnterpriseFlag12;
                case MsPjMain.PjField.pjTaskEnterpriseFlag13:
                    return t.EnterpriseFlag13;
                case MsPjMain.PjField.pjTaskEnterpriseFlag14:
                    return t.EnterpriseFlag14;
                case MsPjMain.PjField.pjTaskEnterpriseFlag15:
                    return t.EnterpriseFlag15;
                case MsPjMain.PjField.pjTaskEnterpriseFlag16:
                    return t.EnterpriseFlag16;
                case MsPjMain.PjField.pjTaskEnterpriseFlag17:
                    return t.EnterpriseFlag17;
                case MsPjMain.PjField.pjTaskEnterpriseFlag18:
                    return t.EnterpriseFlag18;
                case MsPjMain.PjField.pjTaskEnterpriseFlag19:
                    return t.EnterpriseFlag19;
                case MsPjMain.PjField.pjTaskEnterpriseFlag20:
                    return t.EnterpriseFlag20;
                case MsPjMain.PjField.pjTaskEnterpriseNumber1:
                    return t.EnterpriseNumber1;
                case MsPjMain.PjField.pjTaskEnterpriseNumber2:
                    return t.EnterpriseNumber2;
                case MsPjMain.PjField.pjTaskEnterpriseNumber3:
                    return t.EnterpriseNumber3;
                case MsPjMain.PjField.pjTaskEnterpriseNumber4:
                    return t.EnterpriseNumber4;
                case MsPjMain.PjField.pjTaskEnterpriseNumber5:
                    return t.EnterpriseNumber5;
                case MsPjMain.PjField.pjTaskEnterpriseNumber6:
                    return t.EnterpriseNumber6;
                case MsPjMain.PjField.pjTaskEnterpriseNumber7:
                    return t.EnterpriseNumber7;
                case MsPjMain.PjField.pjTaskEnterpriseNumber8:
                    return t.EnterpriseNumber8;
                case MsPjMain.PjField.pjTaskEnterpriseNumber9:
                    return t.EnterpriseNumber9;
                case MsPjMain.PjField.pjTaskEnterpriseNumber10:
                    return t.EnterpriseNumber10;
                case MsPjMain.PjField.pjTaskEnterpriseNumber11:
                    return t.EnterpriseNumber11;
                case MsPjMain.PjField.pjTaskEnterpriseNumber12:
                    return t.EnterpriseNumber12;
                case MsPjMain.PjField.pjTaskEnterpriseNumber13:
                    return t.EnterpriseNumber13;
                case MsPjMain.PjField.pjTaskEnterpriseNumber14:
                    return t.EnterpriseNumber14;
                case MsPjMain.PjField.pjTaskEnterpriseNumber15:
                    return t.EnterpriseNumber15;
                case MsPjMain.PjField.pjTaskEnterpriseNumber16:
                    return t.EnterpriseNumber16;
                case MsPjMain.PjField.pjTaskEnterpriseNumber17:
                    return t.EnterpriseNumber17;
                case MsPjMain.PjField.pjTaskEnterpriseNumber18:
                    return t.EnterpriseNumber18;
                case MsPjMain.PjField.pjTaskEnterpriseNumber19:
                    return t.EnterpriseNumber19;
                case MsPjMain.PjField.pjTaskEnterpriseNumber20:
                    return t.EnterpriseNumber20;
                case MsPjMain.PjField.pjTaskEnterpriseNumber21:
                    return t.EnterpriseNumber21;
                case MsPjMain.PjField.pjTaskEnterpriseNumber22:
                    return t.EnterpriseNumber22;
                case MsPjMain.PjField.pjTaskEnterpriseNumber23:
                    return t.EnterpriseNumber23;
                case MsPjMain.PjField.pjTaskEnterpriseNumber24:
                    return t.EnterpriseNumber24;
                case MsPjMain.PjField.pjTaskEnterpriseNumber25:
                    return t.EnterpriseNumber25;
                case MsPjMain.PjField.pjTaskEnterpriseNumber26:
                    return t.EnterpriseNumber26;
                case MsPjMain.PjField.pjTaskEnterpriseNumber27:
                    return t.EnterpriseNumber27;
                case MsPjMain.PjField.pjTaskEnterpriseNumber28:
                    return t.EnterpriseNumber28;
                case MsPjMain.PjField.pjTaskEnterpriseNumber29:
                    return t.EnterpriseNumber29;
                case MsPjMain.PjField.pjTaskEnterpriseNumber30:
                    return t.EnterpriseNumber30;
                case MsPjMain.PjField.pjTaskEnterpriseNumber31:
                    return t.EnterpriseNumber31;
                case MsPjMain.PjField.pjTaskEnterpriseNumber32:
                    return t.EnterpriseNumber32;
                case MsPjMain.PjField.pjTaskEnterpriseNumber33:
                    return t.EnterpriseNumber33;
                case MsPjMain.PjField.pjTaskEnterpriseNumber34:
                    return t.EnterpriseNumber34;
                case MsPjMain.PjField.pjTaskEnterpriseNumber35:
                    return t.EnterpriseNumber35;
                case MsPjMain.PjField.pjTaskEnterpriseNumber36:
                    return t.EnterpriseNumber36;
                case MsPjMain.PjField.pjTaskEnterpriseNumber37:
                    return t.EnterpriseNumber37;
                case MsPjMain.PjField.pjTaskEnterpriseNumber38:
                    return t.EnterpriseNumber38;
                case MsPjMain.PjField.pjTaskEnterpriseNumber39:
                    return t.EnterpriseNumber39;
                case MsPjMain.PjField.pjTaskEnterpriseNumber40:
                    return t.EnterpriseNumber40;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode1:
                    return t.EnterpriseOutlineCode1;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode2:
                    return t.EnterpriseOutlineCode2;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode3:
                    return t.EnterpriseOutlineCode3;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode4:
                    return t.EnterpriseOutlineCode4;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode5:
                    return t.EnterpriseOutlineCode5;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode6:
                    return t.EnterpriseOutlineCode6;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode7:
                    return t.EnterpriseOutlineCode7;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode8:
                    return t.EnterpriseOutlineCode8;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode9:
                    return t.EnterpriseOutlineCode9;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode10:
                    return t.EnterpriseOutlineCode10;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode11:
                    return t.EnterpriseOutlineCode11;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode12:
                    return t.EnterpriseOutlineCode12;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode13:
                    return t.EnterpriseOutlineCode13;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode14:
                    return t.EnterpriseOutlineCode14;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode15:
                    return t.EnterpriseOutlineCode15;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode16:
                    return t.EnterpriseOutlineCode16;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode17:
                    return t.EnterpriseOutlineCode17;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode18:
                    return t.EnterpriseOutlineCode18;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode19:
                    return t.EnterpriseOutlineCode19;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode20:
                    return t.EnterpriseOutlineCode20;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode21:
                    return t.EnterpriseOutlineCode21;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode22:
                    return t.EnterpriseOutlineCode22;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode23:
                    return t.EnterpriseOutlineCode23;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode24:
                    return t.EnterpriseOutlineCode24;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode25:
                    return t.EnterpriseOutlineCode25;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode26:
                    return t.EnterpriseOutlineCode26;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode27:
                    return t.EnterpriseOutlineCode27;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode28:
                    return t.EnterpriseOutlineCode28;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode29:
                    return t.EnterpriseOutlineCode29;
                case MsPjMain.PjField.pjTaskEnterpriseOutlineCode30:
                    return t.EnterpriseOutlineCode30;
                case MsPjMain.PjField.pjTaskEnterpriseText1:
                    return t.EnterpriseText1;
                case MsPjMain.PjField.pjTaskEnterpriseText2:
                    return t.EnterpriseText2;
                case MsPjMain.PjField.pjTaskEnterpriseText3:
                    return t.EnterpriseText3;
                case MsPjMain.PjField.pjTaskEnterpriseText4:
                    return t.EnterpriseText4;
                case MsPjMain.PjField.pjTaskEnterpriseText5:
                    return t.EnterpriseText5;
                case MsPjMain.PjField.pjTaskEnterpriseText6:
                    return t.EnterpriseText6;
                case MsPjMain.PjField.pjTaskEnterpriseText7:
                    return t.EnterpriseText7;
                case MsPjMain.PjField.pjTaskEnterpriseText8:
                    return t.EnterpriseText8;
                case MsPjMain.PjField.pjTaskEnterpriseText9:
                    return t.EnterpriseText9;
                case MsPjMain.PjField.pjTaskEnterpriseText10:
                    return t.EnterpriseText10;
                case MsPjMain.PjField.pjTaskEnterpriseText11:
                    return t.EnterpriseText11;
                case MsPjMain.PjField.pjTaskEnterpriseText12:
                    return t.EnterpriseText12;
                case MsPjMain.PjField.pjTaskEnterpriseText13:
                    return t.EnterpriseText13;
                case MsPjMain.PjField.pjTaskEnterpriseText14:
                    return t.EnterpriseText14;
                case MsPjMain.PjField.pjTaskEnterpriseText15:
                    return t.EnterpriseText15;
                case MsPjMain.PjField.pjTaskEnterpriseText16:
                    return t.EnterpriseText16;
                case MsPjMain.PjField.pjTaskEnterpriseText17:
                    return t.EnterpriseText17;
                case MsPjMain.PjField.pjTaskEnterpriseText18:
                    return t.EnterpriseText18;
                case MsPjMain.PjField.pjTaskEnterpriseText19:
                    return t.EnterpriseText19;
                case MsPjMain.PjField.pjTaskEnterpriseText20:
                    return t.EnterpriseText20;
                case MsPjMain.PjField.pjTaskEnterpriseText21:
                    return t.EnterpriseText21;
                case MsPjMain.PjField.pjTaskEnterpriseText22:
                    return t.EnterpriseText22;
                case MsPjMain.PjField.pjTaskEnterpriseText23:
                    return t.EnterpriseText23;
                case MsPjMain.PjField.pjTaskEnterpriseText24:
                    return t.EnterpriseText24;
                case MsPjMain.PjField.pjTaskEnterpriseText25:
                    return t.EnterpriseText25;
                case MsPjMain.PjField.pjTaskEnterpriseText26:
                    return t.EnterpriseText26;
                case MsPjMain.PjField.pjTaskEnterpriseText27:
                    return t.EnterpriseText27;
                case MsPjMain.PjField.pjTaskEnterpriseText28:
                    return t.EnterpriseText28;
                case MsPjMain.PjField.pjTaskEnterpriseText29:
                    return t.EnterpriseText29;
                case MsPjMain.PjField.pjTaskEnterpriseText30:
                    return t.EnterpriseText30;
                case MsPjMain.PjField.pjTaskEnterpriseText31:
                    return t.EnterpriseText31;
                case MsPjMain.PjField.pjTaskEnterpriseText32:
                    return t.EnterpriseText32;
                case MsPjMain.PjField.pjTaskEnterpriseText33:
                    return t.EnterpriseText33;
                case MsPjMain.PjField.pjTaskEnterpriseText34:
                    return t.EnterpriseText34;
                case MsPjMain.PjField.pjTaskEnterpriseText35:
                    return t.EnterpriseText35;
                case MsPjMain.PjField.pjTaskEnterpriseText36:
                    return t.EnterpriseText36;
                case MsPjMain.PjField.pjTaskEnterpriseText37:
                    return t.EnterpriseText37;
                case MsPjMain.PjField.pjTaskEnterpriseText38:
                    return t.EnterpriseText38;
                case MsPjMain.PjField.pjTaskEnterpriseText39:
                    return t.EnterpriseText39;
                case MsPjMain.PjField.pjTaskEnterpriseText40:
                    return t.EnterpriseText40;
                case MsPjMain.PjField.pjTaskEnterpriseProjectCost1:
                    return t.EnterpriseProjectCost1;
                case MsPjMain.PjField.pjTaskEnterpriseProjectCost2:
                    return t.EnterpriseProjectCost2;
                case MsPjMain.PjField.pjTaskEnterpriseProjectCost3:
                    return t.EnterpriseProjectCost3;
                case MsPjMain.PjField.pjTaskEnterpriseProjectCost4:
                    return t.EnterpriseProjectCost4;
                case MsPjMain.PjField.pjTaskEnterpriseProjectCost5:
                    return t.EnterpriseProjectCost5;
                case MsPjMain.PjField.pjTaskEnterpriseProjectCost6:
                    return t.EnterpriseProjectCost6;
                case MsPjMain.PjField.pjTaskEnterpriseProjectCost7:
                    return t.EnterpriseProjectCost7;
                case MsPjMain.PjField.pjTaskEnterpriseProjectCost8:
                    return t.EnterpriseProjectCost8;
                case MsPjMain.PjField.pjTaskEnterpriseProjectCost9:
                    return t.EnterpriseProjectCost9;
                case MsPjMain.PjField.pjTaskEnterpriseProjectCost10:
                    return t.EnterpriseProjectCost10;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate1:
                    return t.EnterpriseProjectDate1;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate2:
                    return t.EnterpriseProjectDate2;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate3:
                    return t.EnterpriseProjectDate3;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate4:
                    return t.EnterpriseProjectDate4;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate5:
                    return t.EnterpriseProjectDate5;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate6:
                    return t.EnterpriseProjectDate6;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate7:
                    return t.EnterpriseProjectDate7;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate8:
                    return t.EnterpriseProjectDate8;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate9:
                    return t.EnterpriseProjectDate9;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate10:
                    return t.EnterpriseProjectDate10;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate11:
                    return t.EnterpriseProjectDate11;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate12:
                    return t.EnterpriseProjectDate12;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate13:
                    return t.EnterpriseProjectDate13;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate14:
                    return t.EnterpriseProjectDate14;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate15:
                    return t.EnterpriseProjectDate15;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate16:
                    return t.EnterpriseProjectDate16;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate17:
                    return t.EnterpriseProjectDate17;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate18:
                    return t.EnterpriseProjectDate18;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate19:
                    return t.EnterpriseProjectDate19;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate20:
                    return t.EnterpriseProjectDate20;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate21:
                    return t.EnterpriseProjectDate21;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate22:
                    return t.EnterpriseProjectDate22;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate23:
                    return t.EnterpriseProjectDate23;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate24:
                    return t.EnterpriseProjectDate24;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate25:
                    return t.EnterpriseProjectDate25;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate26:
                    return t.EnterpriseProjectDate26;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate27:
                    return t.EnterpriseProjectDate27;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate28:
                    return t.EnterpriseProjectDate28;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate29:
                    return t.EnterpriseProjectDate29;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDate30:
                    return t.EnterpriseProjectDate30;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDuration1:
                    return t.EnterpriseProjectDuration1;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDuration2:
                    return t.EnterpriseProjectDuration2;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDuration3:
                    return t.EnterpriseProjectDuration3;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDuration4:
                    return t.EnterpriseProjectDuration4;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDuration5:
                    return t.EnterpriseProjectDuration5;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDuration6:
                    return t.EnterpriseProjectDuration6;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDuration7:
                    return t.EnterpriseProjectDuration7;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDuration8:
                    return t.EnterpriseProjectDuration8;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDuration9:
                    return t.EnterpriseProjectDuration9;
                case MsPjMain.PjField.pjTaskEnterpriseProjectDuration10:
                    return t.EnterpriseProjectDuration10;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode1:
                    return t.EnterpriseProjectOutlineCode1;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode2:
                    return t.EnterpriseProjectOutlineCode2;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode3:
                    return t.EnterpriseProjectOutlineCode3;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode4:
                    return t.EnterpriseProjectOutlineCode4;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode5:
                    return t.EnterpriseProjectOutlineCode5;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode6:
                    return t.EnterpriseProjectOutlineCode6;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode7:
                    return t.EnterpriseProjectOutlineCode7;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode8:
                    return t.EnterpriseProjectOutlineCode8;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode9:
                    return t.EnterpriseProjectOutlineCode9;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode10:
                    return t.EnterpriseProjectOutlineCode10;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode11:
                    return t.EnterpriseProjectOutlineCode11;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode12:
                    return t.EnterpriseProjectOutlineCode12;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode13:
                    return t.EnterpriseProjectOutlineCode13;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode14:
                    return t.EnterpriseProjectOutlineCode14;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode15:
                    return t.EnterpriseProjectOutlineCode15;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode16:
                    return t.EnterpriseProjectOutlineCode16;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode17:
                    return t.EnterpriseProjectOutlineCode17;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode18:
                    return t.EnterpriseProjectOutlineCode18;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode19:
                    return t.EnterpriseProjectOutlineCode19;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode20:
                    return t.EnterpriseProjectOutlineCode20;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode21:
                    return t.EnterpriseProjectOutlineCode21;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode22:
                    return t.EnterpriseProjectOutlineCode22;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode23:
                    return t.EnterpriseProjectOutlineCode23;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode24:
                    return t.EnterpriseProjectOutlineCode24;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode25:
                    return t.EnterpriseProjectOutlineCode25;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode26:
                    return t.EnterpriseProjectOutlineCode26;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode27:
                    return t.EnterpriseProjectOutlineCode27;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode28:
                    return t.EnterpriseProjectOutlineCode28;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode29:
                    return t.EnterpriseProjectOutlineCode29;
                case MsPjMain.PjField.pjTaskEnterpriseProjectOutlineCode30:
                    return t.EnterpriseProjectOutlineCode30;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag1:
                    return t.EnterpriseProjectFlag1;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag2:
                    return t.EnterpriseProjectFlag2;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag3:
                    return t.EnterpriseProjectFlag3;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag4:
                    return t.EnterpriseProjectFlag4;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag5:
                    return t.EnterpriseProjectFlag5;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag6:
                    return t.EnterpriseProjectFlag6;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag7:
                    return t.EnterpriseProjectFlag7;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag8:
                    return t.EnterpriseProjectFlag8;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag9:
                    return t.EnterpriseProjectFlag9;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag10:
                    return t.EnterpriseProjectFlag10;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag11:
                    return t.EnterpriseProjectFlag11;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag12:
                    return t.EnterpriseProjectFlag12;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag13:
                    return t.EnterpriseProjectFlag13;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag14:
                    return t.EnterpriseProjectFlag14;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag15:
                    return t.EnterpriseProjectFlag15;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag16:
                    return t.EnterpriseProjectFlag16;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag17:
                    return t.EnterpriseProjectFlag17;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag18:
                    return t.EnterpriseProjectFlag18;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag19:
                    return t.EnterpriseProjectFlag19;
                case MsPjMain.PjField.pjTaskEnterpriseProjectFlag20:
                    return t.EnterpriseProjectFlag20;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber1:
                    return t.EnterpriseProjectNumber1;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber2:
                    return t.EnterpriseProjectNumber2;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber3:
                    return t.EnterpriseProjectNumber3;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber4:
                    return t.EnterpriseProjectNumber4;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber5:
                    return t.EnterpriseProjectNumber5;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber6:
                    return t.EnterpriseProjectNumber6;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber7:
                    return t.EnterpriseProjectNumber7;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber8:
                    return t.EnterpriseProjectNumber8;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber9:
                    return t.EnterpriseProjectNumber9;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber10:
                    return t.EnterpriseProjectNumber10;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber11:
                    return t.EnterpriseProjectNumber11;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber12:
                    return t.EnterpriseProjectNumber12;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber13:
                    return t.EnterpriseProjectNumber13;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber14:
                    return t.EnterpriseProjectNumber14;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber15:
                    return t.EnterpriseProjectNumber15;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber16:
                    return t.EnterpriseProjectNumber16;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber17:
                    return t.EnterpriseProjectNumber17;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber18:
                    return t.EnterpriseProjectNumber18;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber19:
                    return t.EnterpriseProjectNumber19;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber20:
                    return t.EnterpriseProjectNumber20;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber21:
                    return t.EnterpriseProjectNumber21;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber22:
                    return t.EnterpriseProjectNumber22;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber23:
                    return t.EnterpriseProjectNumber23;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber24:
                    return t.EnterpriseProjectNumber24;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber25:
                    return t.EnterpriseProjectNumber25;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber26:
                    return t.EnterpriseProjectNumber26;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber27:
                    return t.EnterpriseProjectNumber27;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber28:
                    return t.EnterpriseProjectNumber28;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber29:
                    return t.EnterpriseProjectNumber29;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber30:
                    return t.EnterpriseProjectNumber30;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber31:
                    return t.EnterpriseProjectNumber31;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber32:
                    return t.EnterpriseProjectNumber32;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber33:
                    return t.EnterpriseProjectNumber33;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber34:
                    return t.EnterpriseProjectNumber34;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber35:
                    return t.EnterpriseProjectNumber35;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber36:
                    return t.EnterpriseProjectNumber36;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber37:
                    return t.EnterpriseProjectNumber37;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber38:
                    return t.EnterpriseProjectNumber38;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber39:
                    return t.EnterpriseProjectNumber39;
                case MsPjMain.PjField.pjTaskEnterpriseProjectNumber40:
                    return t.EnterpriseProjectNumber40;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText1:
                    return t.EnterpriseProjectText1;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText2:
                    return t.EnterpriseProjectText2;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText3:
                    return t.EnterpriseProjectText3;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText4:
                    return t.EnterpriseProjectText4;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText5:
                    return t.EnterpriseProjectText5;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText6:
                    return t.EnterpriseProjectText6;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText7:
                    return t.EnterpriseProjectText7;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText8:
                    return t.EnterpriseProjectText8;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText9:
                    return t.EnterpriseProjectText9;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText10:
                    return t.EnterpriseProjectText10;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText11:
                    return t.EnterpriseProjectText11;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText12:
                    return t.EnterpriseProjectText12;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText13:
                    return t.EnterpriseProjectText13;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText14:
                    return t.EnterpriseProjectText14;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText15:
                    return t.EnterpriseProjectText15;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText16:
                    return t.EnterpriseProjectText16;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText17:
                    return t.EnterpriseProjectText17;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText18:
                    return t.EnterpriseProjectText18;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText19:
                    return t.EnterpriseProjectText19;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText20:
                    return t.EnterpriseProjectText20;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText21:
                    return t.EnterpriseProjectText21;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText22:
                    return t.EnterpriseProjectText22;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText23:
                    return t.EnterpriseProjectText23;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText24:
                    return t.EnterpriseProjectText24;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText25:
                    return t.EnterpriseProjectText25;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText26:
                    return t.EnterpriseProjectText26;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText27:
                    return t.EnterpriseProjectText27;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText28:
                    return t.EnterpriseProjectText28;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText29:
                    return t.EnterpriseProjectText29;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText30:
                    return t.EnterpriseProjectText30;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText31:
                    return t.EnterpriseProjectText31;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText32:
                    return t.EnterpriseProjectText32;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText33:
                    return t.EnterpriseProjectText33;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText34:
                    return t.EnterpriseProjectText34;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText35:
                    return t.EnterpriseProjectText35;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText36:
                    return t.EnterpriseProjectText36;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText37:
                    return t.EnterpriseProjectText37;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText38:
                    return t.EnterpriseProjectText38;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText39:
                    return t.EnterpriseProjectText39;
                case MsPjMain.PjField.pjTaskEnterpriseProjectText40:
                    return t.EnterpriseProjectText40;
                case MsPjMain.PjField.pjTaskPhysicalPercentComplete:
                    return t.PhysicalPercentComplete;
                case MsPjMain.PjField.pjTaskEarnedValueMethod:
                    return t.EarnedValueMethod;
                case MsPjMain.PjField.pjTaskActualWorkProtected:
                    return t.ActualWorkProtected;
                case MsPjMain.PjField.pjTaskActualOvertimeWorkProtected:
                    return t.ActualOvertimeWorkProtected;
                case MsPjMain.PjField.pjTaskGuid:
                    return t.Guid;
                case MsPjMain.PjField.pjTaskCalendarGuid:
                    return t.CalendarGuid;
                case MsPjMain.PjField.pjTaskDeliverableGuid:
                    return t.DeliverableGuid;
                case MsPjMain.PjField.pjTaskDeliverableType:
                    return t.DeliverableType;
                case MsPjMain.PjField.pjTaskDeliverableStart:
                    return t.DeliverableStart;
                case MsPjMain.PjField.pjTaskDeliverableFinish:
                    return t.DeliverableFinish;
                case MsPjMain.PjField.pjTaskIsPublished:
                    return t.IsPublished;
                case MsPjMain.PjField.pjTaskStatusManagerName:
                    return t.StatusManagerName;
                case MsPjMain.PjField.pjTaskErrorMessage:
                    return t.ErrorMessage;
                case MsPjMain.PjField.pjTaskBudgetWork:
                    return t.BudgetWork;
                case MsPjMain.PjField.pjTaskBudgetCost:
                    return t.BudgetCost;
                case MsPjMain.PjField.pjTaskBaselineFixedCostAccrual:
                    return t.BaselineFixedCostAccrual;
                case MsPjMain.PjField.pjTaskBaselineDeliverableStart:
                    return t.BaselineDeliverableStart;
                case MsPjMain.PjField.pjTaskBaselineDeliverableFinish:
                    return t.BaselineDeliverableFinish;
                case MsPjMain.PjField.pjTaskBaselineBudgetWork:
                    return t.BaselineBudgetWork;
                case MsPjMain.PjField.pjTaskBaselineBudgetCost:
                    return t.BaselineBudgetCost;
                case MsPjMain.PjField.pjTaskBaseline1FixedCostAccrual:
                    return t.Baseline1FixedCostAccrual;
                case MsPjMain.PjField.pjTaskBaseline1DeliverableStart:
                    return t.Baseline1DeliverableStart;
                case MsPjMain.PjField.pjTaskBaseline1DeliverableFinish:
                    return t.Baseline1DeliverableFinish;
                case MsPjMain.PjField.pjTaskBaseline1BudgetWork:
                    return t.Baseline1BudgetWork;
                case MsPjMain.PjField.pjTaskBaseline1BudgetCost:
                    return t.Baseline1BudgetCost;
                case MsPjMain.PjField.pjTaskBaseline2FixedCostAccrual:
                    return t.Baseline2FixedCostAccrual;
                case MsPjMain.PjField.pjTaskBaseline2DeliverableStart:
                    return t.Baseline2DeliverableStart;
                case MsPjMain.PjField.pjTaskBaseline2DeliverableFinish:
                    return t.Baseline2DeliverableFinish;
                case MsPjMain.PjField.pjTaskBaseline2BudgetWork:
                    return t.Baseline2BudgetWork;
                case MsPjMain.PjField.pjTaskBaseline2BudgetCost:
                    return t.Baseline2BudgetCost;
                case MsPjMain.PjField.pjTaskBaseline3FixedCostAccrual:
                    return t.Baseline3FixedCostAccrual;
                case MsPjMain.PjField.pjTaskBaseline3DeliverableStart:
                    return t.Baseline3DeliverableStart;
                case MsPjMain.PjField.pjTaskBaseline3DeliverableFinish:
                    return t.Baseline3DeliverableFinish;
                case MsPjMain.PjField.pjTaskBaseline3BudgetWork:
                    return t.Baseline3BudgetWork;
                case MsPjMain.PjField.pjTaskBaseline3BudgetCost:
                    return t.Baseline3BudgetCost;
                case MsPjMain.PjField.pjTaskBaseline4FixedCostAccrual:
                    return t.Baseline4FixedCostAccrual;
                case MsPjMain.PjField.pjTaskBaseline4DeliverableStart:
                    return t.Baseline4DeliverableStart;
                case MsPjMain.PjField.pjTaskBaseline4DeliverableFinish:
                    return t.Baseline4DeliverableFinish;
                case MsPjMain.PjField.pjTaskBaseline4BudgetWork:
                    return t.Baseline4BudgetWork;
                case MsPjMain.PjField.pjTaskBaseline4BudgetCost:
                    return t.Baseline4BudgetCost;
                case MsPjMain.PjField.pjTaskBaseline5FixedCostAccrual:
                    return t.Baseline5FixedCostAccrual;
                case MsPjMain.PjField.pjTaskBaseline5DeliverableStart:
                    return t.Baseline5DeliverableStart;
                case MsPjMain.PjField.pjTaskBaseline5DeliverableFinish:
                    return t.Baseline5DeliverableFinish;
                case MsPjMain.PjField.pjTaskBaseline5BudgetWork:
                    return t.Baseline5BudgetWork;
                case MsPjMain.PjField.pjTaskBaseline5BudgetCost:
                    return t.Baseline5BudgetCost;
                case MsPjMain.PjField.pjTaskBaseline6FixedCostAccrual:
                    return t.Baseline6FixedCostAccrual;
                case MsPjMain.PjField.pjTaskBaseline6DeliverableStart:
                    return t.Baseline6DeliverableStart;
                case MsPjMain.PjField.pjTaskBaseline6DeliverableFinish:
                    return t.Baseline6DeliverableFinish;
                case MsPjMain.PjField.pjTaskBaseline6BudgetWork:
                    return t.Baseline6BudgetWork;
                case MsPjMain.PjField.pjTaskBaseline6BudgetCost:
                    return t.Baseline6BudgetCost;
                case MsPjMain.PjField.pjTaskBaseline7FixedCostAccrual:
                    return t.Baseline7FixedCostAccrual;
                case MsPjMain.PjField.pjTaskBaseline7DeliverableStart:
                    return t.Baseline7DeliverableStart;
                case MsPjMain.PjField.pjTaskBaseline7DeliverableFinish:
                    return t.Baseline7DeliverableFinish;
                case MsPjMain.PjField.pjTaskBaseline7BudgetWork:
                    return t.Baseline7BudgetWork;
                case MsPjMain.PjField.pjTaskBaseline7BudgetCost:
                    return t.Baseline7BudgetCost;
                case MsPjMain.PjField.pjTaskBaseline8FixedCostAccrual:
                    return t.Baseline8FixedCostAccrual;
                case MsPjMain.PjField.pjTaskBaseline8DeliverableStart:
                    return t.Baseline8DeliverableStart;
                case MsPjMain.PjField.pjTaskBaseline8DeliverableFinish:
                    return t.Baseline8DeliverableFinish;
                case MsPjMain.PjField.pjTaskBaseline8BudgetWork:
                    return t.Baseline8BudgetWork;
                case MsPjMain.PjField.pjTaskBaseline8BudgetCost:
                    return t.Baseline8BudgetCost;
                case MsPjMain.PjField.pjTaskBaseline9FixedCostAccrual:
                    return t.Baseline9FixedCostAccrual;
                case MsPjMain.PjField.pjTaskBaseline9DeliverableStart:
                    return t.Baseline9DeliverableStart;
                case MsPjMain.PjField.pjTaskBaseline9DeliverableFinish:
                    return t.Baseline9DeliverableFinish;
                case MsPjMain.PjField.pjTaskBaseline9BudgetWork:
                    return t.Baseline9BudgetWork;
                case MsPjMain.PjField.pjTaskBaseline9BudgetCost:
                    return t.Baseline9BudgetCost;
                case MsPjMain.PjField.pjTaskBaseline10FixedCostAccrual:
                    return t.Baseline10FixedCostAccrual;
                case MsPjMain.PjField.pjTaskBaseline10DeliverableStart:
                    return t.Baseline10DeliverableStart;
                case MsPjMain.PjField.pjTaskBaseline10DeliverableFinish:
                    return t.Baseline10DeliverableFinish;
                case MsPjMain.PjField.pjTaskBaseline10BudgetWork:
                    return t.Baseline10BudgetWork;
                case MsPjMain.PjField.pjTaskBaseline10BudgetCost:
                    return t.Baseline10BudgetCost;
                case MsPjMain.PjField.pjTaskRecalcFlags:
                    return t.RecalcFlags;
                case MsPjMain.PjField.pjTaskDeliverableName:
                    return t.DeliverableName;
                // Active is read here without the fallback IsActive applies, so a failed read
                // throws out of this method instead of counting as active.
                case MsPjMain.PjField.pjTaskActive:
                    return t.Active;
                case MsPjMain.PjField.pjTaskManual:
                    return t.Manual;
                case MsPjMain.PjField.pjTaskPlaceholder:
                    return t.Placeholder;
                case MsPjMain.PjField.pjTaskWarning:
                    return t.Warning;
                // StartText, FinishText and DurationText, and the baseline Text cases below, give
                // the text forms, while Start, Finish and Duration above give the typed values.
                case MsPjMain.PjField.pjTaskStartText:
                    return t.StartText;
                case MsPjMain.PjField.pjTaskFinishText:
                    return t.FinishText;
                case MsPjMain.PjField.pjTaskDurationText:
                    return t.DurationText;
                case MsPjMain.PjField.pjTaskIsStartValid:
                    return t.IsStartValid;
                case MsPjMain.PjField.pjTaskIsFinishValid:
                    return t.IsFinishValid;
                case MsPjMain.PjField.pjTaskIsDurationValid:
                    return t.IsDurationValid;
                case MsPjMain.PjField.pjTaskBaselineStartText:
                    return t.BaselineStartText;
                case MsPjMain.PjField.pjTaskBaselineFinishText:
                    return t.BaselineFinishText;
                case MsPjMain.PjField.pjTaskBaselineDurationText:
                    return t.BaselineDurationText;
                case MsPjMain.PjField.pjTaskBaseline1StartText:
                    return t.Baseline1StartText;
                case MsPjMain.PjField.pjTaskBaseline1FinishText:
                    return t.Baseline1FinishText;
                case MsPjMain.PjField.pjTaskBaseline1DurationText:
                    return t.Baseline1DurationText;
                case MsPjMain.PjField.pjTaskBaseline2StartText:
                    return t.Baseline2StartText;
                case MsPjMain.PjField.pjTaskBaseline2FinishText:
                    return t.Baseline2FinishText;
                case MsPjMain.PjField.pjTaskBaseline2DurationText:
                    return t.Baseline2DurationText;
                case MsPjMain.PjField.pjTaskBaseline3StartText:
                    return t.Baseline3StartText;
                case MsPjMain.PjField.pjTaskBaseline3FinishText:
                    return t.Baseline3FinishText;
                case MsPjMain.PjField.pjTaskBaseline3DurationText:
                    return t.Baseline3DurationText;
                case MsPjMain.PjField.pjTaskBaseline4StartText:
                    return t.Baseline4StartText;
                case MsPjMain.PjField.pjTaskBaseline4FinishText:
                    return t.Baseline4FinishText;
                case MsPjMain.PjField.pjTaskBaseline4DurationText:
                    return t.Baseline4DurationText;
                case MsPjMain.PjField.pjTaskBaseline5StartText:
                    return t.Baseline5StartText;
                case MsPjMain.PjField.pjTaskBaseline5FinishText:
                    return t.Baseline5FinishText;
                case MsPjMain.PjField.pjTaskBaseline5DurationText:
                    return t.Baseline5DurationText;
                case MsPjMain.PjField.pjTaskBaseline6StartText:
                    return t.Baseline6StartText;
                case MsPjMain.PjField.pjTaskBaseline6FinishText:
                    return t.Baseline6FinishText;
                case MsPjMain.PjField.pjTaskBaseline6DurationText:
                    return t.Baseline6DurationText;
                case MsPjMain.PjField.pjTaskBaseline7StartText:
                    return t.Baseline7StartText;
                case MsPjMain.PjField.pjTaskBaseline7FinishText:
                    return t.Baseline7FinishText;
                case MsPjMain.PjField.pjTaskBaseline7DurationText:
                    return t.Baseline7DurationText;
                case MsPjMain.PjField.pjTaskBaseline8StartText:
                    return t.Baseline8StartText;
                case MsPjMain.PjField.pjTaskBaseline8FinishText:
                    return t.Baseline8FinishText;
                case MsPjMain.PjField.pjTaskBaseline8DurationText:
                    return t.Baseline8DurationText;
                case MsPjMain.PjField.pjTaskBaseline9StartText:
                    return t.Baseline9StartText;
                case MsPjMain.PjField.pjTaskBaseline9FinishText:
                    return t.Baseline9FinishText;
                case MsPjMain.PjField.pjTaskBaseline9DurationText:
                    return t.Baseline9DurationText;
                case MsPjMain.PjField.pjTaskBaseline10StartText:
                    return t.Baseline10StartText;
                case MsPjMain.PjField.pjTaskBaseline10FinishText:
                    return t.Baseline10FinishText;
                case MsPjMain.PjField.pjTaskBaseline10DurationText:
                    return t.Baseline10DurationText;
                case MsPjMain.PjField.pjTaskIgnoreWarnings:
                    return t.IgnoreWarnings;
                case MsPjMain.PjField.pjTaskScheduledStart:
                    return t.ScheduledStart;
                case MsPjMain.PjField.pjTaskScheduledFinish:
                    return t.ScheduledFinish;
                case MsPjMain.PjField.pjTaskScheduledDuration:
                    return t.ScheduledDuration;
                case MsPjMain.PjField.pjTaskPathDrivingPredecessor:
                    return t.PathDrivingPredecessor;
                case MsPjMain.PjField.pjTaskPathPredecessor:
                    return t.PathPredecessor;
                case MsPjMain.PjField.pjTaskPathDrivenSuccessor:
                    return t.PathDrivenSuccessor;
                case MsPjMain.PjField.pjTaskPathSuccessor:
                    return t.PathSuccessor;
                // Any constant without a case is read through GetField as display text. A failure
                // yields an empty string, which callers cannot tell apart from a field that is
                // simply blank.
                default:
                    object fieldValue;
                    try
                    {
                        fieldValue = t.GetField(field);
                    }
                    catch (Exception e)
                    {
                        fieldValue = string.Empty;
                    }

                    return fieldValue;
            }
        }

        #endregion

        #region Settable Task Value Related Functions

        /// <summary>
        /// Earliest Start across the non-null tasks, computed over ToArray so blank rows are
        /// ignored. A null collection throws ArgumentNullException without a parameter name.
        /// </summary>
        public static DateTime Start(this MsPjMain.Tasks tsks)
        {
            if (tsks == null)
            {
                throw new ArgumentNullException(); 
            }

            // Each task's Start is read live from the interop object while Min runs.
            return tsks.ToArray().Min(t => t.Start);
        }

        /// <summary>
        /// Latest Finish across the non-null tasks. Together with Start it gives the span Merge
        /// uses for the merged task's duration.
        /// </summary>
        public static DateTime Finish(this MsPjMain.Tasks tsks)
        {
            if (tsks == null)
            {
                throw new ArgumentNullException();
            }

            return tsks.ToArray().Max(t => t.Finish);
        }

        /// <summary>
        /// Replaces the tasks in the collection with one new task named mergeName. In order, it
        /// measures the combined start-to-finish span, captures the set's predecessor and successor
        /// links through GetTasksDependencies, inserts the new task at the first task's ID with the
        /// span as its duration, recreates each captured link on it, and then deletes the original
        /// tasks. The links must be captured before the deletions, because deleting a task removes
        /// its links. Returns null for a null collection or a blank name.
        /// </summary>
        public static MsPjMain.Task Merge(this MsPjMain.Tasks tsks, string mergeName, IMSPIntegratedProjectHelper mph)
        {
            if (tsks == null || string.IsNullOrWhiteSpace(mergeName))
            {
                return null; 
            }

            // The span is measured before the new task is added, so the merged task cannot widen
            // its own duration.
            var tsksStart = tsks.Start(); 
            var tsksFinish = tsks.Finish();

            // Both link lists are taken through the helper while all the original tasks still
            // exist.
            var tsksPredecessors = tsks.PredecessorDependencies(mph);
            var tsksSuccessors = tsks.SuccessorDependencies(mph);

            // Tasks.Add with the first task's ID as the position inserts the new task at that row,
            // and the rows below, including the originals, shift down. For that reason the
            // originals are tracked later through their Task objects and UIDs rather than by row
            // ID.
            var mergedTask = tsks.Add(mergeName, tsks[1].ID);
            // Clearing Estimated keeps the new duration from being flagged as an estimate.
            mergedTask.Estimated = false; 
            // DateDifference returns the working minutes between the two dates on the project's
            // default calendar, and that minute count becomes the duration. Example: a set that
            // starts Monday at 8:00 and finishes Wednesday at 17:00 on a calendar with eight
            // working hours a day gives 1440 minutes, which is three working days.
            mergedTask.Duration = mergedTask.GetApplication().DateDifference(tsksStart, tsksFinish);

            // The event aggregator comes from Prism's static ContainerLocator, so the container
            // has to be set up before Merge is called. It is resolved once and shared by every
            // link below.
            var ea = Prism.Ioc.ContainerLocator.Container.Resolve<Prism.Events.IEventAggregator>(); 
            foreach (var pred in tsksPredecessors)
            {
                LinkMergedTaskDependency(mergedTask, ea, pred, MSPDependencyDirection.Predecessor);
            }

            foreach(var successor in tsksSuccessors)
            {
                LinkMergedTaskDependency(mergedTask, ea, successor, MSPDependencyDirection.Successor);
            }

            // The array is taken after Add, so it reflects the collection as it stands now. The
            // UID check below keeps the new task out of the deletions if it appears here.
            var tsksArray = tsks.ToArray();
            // Each UID is computed through the same helper used for the merged task, so the
            // comparison below is made like for like.
            var tsksUIDs = tsksArray.Select(t => mph.GetTaskUID(t)).ToArray(); 

            foreach(var tUID in tsksUIDs)
            {
                if (tUID != mph.GetTaskUID(mergedTask))
                {
                    // Positions line up because tsksUIDs was built from tsksArray in the same
                    // order, so the UID's index leads back to its task.
                    tsksArray[Array.IndexOf(tsksUIDs, tUID)].Delete(); 
                }
            }

            return mergedTask; 
        }

        /// <summary>
        /// Recreates one captured link on the merged task and announces it. The lag is converted
        /// from the link's stored minutes, read through its LagType and the From task's project,
        /// into the duration text that LinkPredecessors and LinkSuccessors accept. For a
        /// predecessor link the outside task is the From side; for a successor link it is the To
        /// side. After linking, an AddedDependencyModel describing the link is published. Any
        /// exception skips both the link and the event without a trace.
        /// </summary>
        private static void LinkMergedTaskDependency(MsPjMain.Task mergedTask, Prism.Events.IEventAggregator ea, MsPjMain.TaskDependency tDep, MSPDependencyDirection depCat)
        {
            try
            {
                // The From side's project is used for the conversion in both directions, including
                // successor links where the merged task is on the From side.
                var lagString = MSPDurationUtilities.ConvertDurationMinutesToDurationString(tDep.Lag, tDep.LagType, tDep.From.ProjectObject());
                MSProjectUtilities.Models.AddedDependencyModel addedDependencyModel = null; 
                // The direction decides which end of the captured link becomes the partner of the
                // merged task; the link type and lag carry over unchanged.
                if (depCat == MSPDependencyDirection.Predecessor)
                {
                    mergedTask.LinkPredecessors(tDep.From, tDep.Type, lagString);
                    addedDependencyModel = new MSProjectUtilities.Models.AddedDependencyModel()
                    {
                        MainTask = mergedTask,
                        DependencyTask = tDep.From,
                        DependencyType = tDep.Type,
                        LagString = lagString,
                        DependencyCategory = depCat
                    };
                }
                else
                {
                    // For successor links the captured To task becomes the merged task's
                    // successor, keeping the link's original type and lag.
                    mergedTask.LinkSuccessors(tDep.To, tDep.Type, lagString);
                    addedDependencyModel = new MSProjectUtilities.Models.AddedDependencyModel()
                    {
                        MainTask = mergedTask,
                        DependencyTask = tDep.To,
                        DependencyType = tDep.Type,
                        LagString = lagString,
                        DependencyCategory = depCat
                    };
                }

                // Publishing happens only after the link call returns, so subscribers never hear
                // about a link that failed to be made.
                ea.GetEvent<DepenedencyAddedViaCodeEvent>().Publish(addedDependencyModel);
            }
            catch(Exception e)
            { }
        }
        #endregion

        #region Task Selection Related

        /// <summary>
        /// Set-level predecessor links, delegated to MSPTaskUtilities.GetTasksDependencies; Merge
        /// relies on this to know which links to recreate.
        /// </summary>
        public static MsPjMain.TaskDependency[] PredecessorDependencies(this MsPjMain.Tasks tsks, IMSPIntegratedProjectHelper mph)
        {
            return MSPTaskUtilities.GetTasksDependencies(tsks, MSPDependencyDirection.Predecessor, mph);
        }

        /// <summary>
        /// Takes the From task of each predecessor link. If gathering throws, an empty array is
        /// returned instead, so an empty result does not prove the set has no predecessors. No
        /// de-duplication is done, so a task that is the From side of several returned links
        /// appears once for each link.
        /// </summary>
        public static MsPjMain.Task[] PredecessorTasks(this MsPjMain.Tasks tsks, IMSPIntegratedProjectHelper mph)
        {
            MsPjMain.Task[] tasks = new MsPjMain.Task[0]; 
            try
            {
                tasks = MSPTaskUtilities.GetTasksDependencies(tsks, MSPDependencyDirection.Predecessor, mph).Select(tDep => tDep.From).ToArray();
            }
            catch(Exception e)
            { }
            return tasks; 
        }

        /// <summary>
        /// Set-level successor links from the same MSPTaskUtilities call, with the direction
        /// switched.
        /// </summary>
        public static MsPjMain.TaskDependency[] SuccessorDependencies(this MsPjMain.Tasks tsks, IMSPIntegratedProjectHelper mph)
        {
            return MSPTaskUtilities.GetTasksDependencies(tsks, MSPDependencyDirection.Successor, mph); 
        }

        /// <summary>
        /// Mirror of PredecessorTasks that takes the To task of each successor link, with the same
        /// empty-array result on failure and the same repeats.
        /// </summary>
        public static MsPjMain.Task[] SuccessorTasks(this MsPjMain.Tasks tsks, IMSPIntegratedProjectHelper mph)
        {
            MsPjMain.Task[] tasks = new MsPjMain.Task[0];
            try
            {
                tasks = MSPTaskUtilities.GetTasksDependencies(tsks, MSPDependencyDirection.Successor, mph).Select(tDep => tDep.To).ToArray();
            }
            catch (Exception e)
            { }
            return tasks;
        }

        /// <summary>
        /// Checks that no two non-null tasks show the same display text in the field, and stops at
        /// the first repeat. Comparison is exact and case-sensitive, since the set uses the default
        /// string comparer, so A and a count as different. With includeBlanks false, blank or
        /// whitespace values are ignored and any number of empty cells is allowed; with it true,
        /// two blanks are a duplicate. A read failure on any task returns false, and an empty
        /// collection returns true.
        /// </summary>
        public static bool ValuesInFieldAreUnique(this MsPjMain.Tasks tsks, MsPjMain.PjField fieldConstant, bool includeBlanks = false)
        {
            HashSet<string> allValues = new HashSet<string>();

            foreach (MsPjMain.Task t in tsks)
            {
                if (t != null)
                {
                    string fieldValue = string.Empty;
                    try
                    {
                        fieldValue = t.GetField(fieldConstant);
                    }
                    catch (Exception e)
                    {
                        // A field that cannot be read makes the answer false rather than skipping
                        // the task, so false can mean unreadable as well as duplicated.
                        return false;
                    }

                    // Blank text is only excluded when includeBlanks is false; with it true, the
                    // empty string takes part in the duplicate check like any other value.
                    bool considerValue = true;

                    if (!includeBlanks)
                    {
                        if (string.IsNullOrWhiteSpace(fieldValue))
                        {
                            considerValue = false;
                        }
                    }

                    if (considerValue)
                    {
                        if (allValues.Contains(fieldValue))
                        {
                            return false;
                        }
                        else
                        {
                            allValues.Add(fieldValue);
                        }
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Gathers the non-blank display text of the field from every non-null task into a new
        /// collection of the caller's chosen type. The type decides how duplicates are handled: a
        /// List&lt;string&gt; keeps repeats in task order, while a HashSet&lt;string&gt; keeps each
        /// distinct value once. Failed reads are treated like blanks and left out.
        /// </summary>
        public static T GetFieldValues<T>(this MsPjMain.Tasks tsks, MsPjMain.PjField fieldConstant) where T : ICollection<string>, new()
        {
            T allValues = new T();

            foreach (MsPjMain.Task t in tsks)
            {
                if (t != null)
                {
                    string fieldValue = string.Empty;
                    try
                    {
                        fieldValue = t.GetField(fieldConstant);
                    }
                    catch (Exception e)
                    {
                        fieldValue = string.Empty;
                    }

                    // Whitespace-only text counts as blank here, so a cell holding only spaces is
                    // never added.
                    if (!string.IsNullOrWhiteSpace(fieldValue))
                    {
                        allValues.Add(fieldValue);
                    }
                }
            }

            return allValues;
        }

        /// <summary>
        /// Sets the value of a field. If the function fails then it returns false. 
        /// </summary>
        /// <param name="t"></param>
        /// <param name="field"></param>
        /// <param name="val"></param>
        /// <returns></returns>
        public static bool TrySetField(this MsPjMain.Task t, MsPjMain.PjField field, string val)
        {
            try
            {
                // This calls the interop SetField directly with the value as text, unlike
                // TrySetField2, which goes through MSPTaskUtilities. Only an exception turns into
                // false.
                t.SetField(field, val);
                return true;
            }
            catch (Exception e)
            {
                return false;
            }
        }

        /// <summary>
        /// Saves a baseline for this one task. BaselineSave(false) acts on the selected tasks only,
        /// so the task is selected first. true only reports that no exception was thrown by either
        /// call, and false comes from any exception.
        /// </summary>
        public static bool SetBaseline(this MsPjMain.Task t, IMSPIntegratedProjectHelper mph)
        {
            try
            {
                t.Select(mph);
                t.GetApplication().BaselineSave(false);
                return true;
            }
            catch (Exception e)
            {
                return false;
            }
        }

        /// <summary>
        /// Direct pass-through to MSPTaskUtilities.SetField2; exceptions are not caught here,
        /// unlike TrySetField2.
        /// </summary>
        public static void SetField2(this MsPjMain.Task t, MsPjMain.PjField field, string val)
        {
            MSPTaskUtilities.SetField2(t, field, val);
        }

        /// <summary>
        /// The result comes entirely from MSPTaskUtilities.TrySetField2. IsFieldWritable relies on
        /// it to test whether a field can be written.
        /// </summary>
        public static bool TrySetField2(this MsPjMain.Task t, MsPjMain.PjField field, string val)
        {
            return MSPTaskUtilities.TrySetField2(t, field, val);
        }

        /// <summary>
        /// Links the tasks given in tsks as predecessors of t and raises the dependency event
        /// through MSPTaskUtilities.LinkDependenciesAndTriggerEvent. tsks is passed on unchanged as
        /// object, so the forms it may take are defined there.
        /// </summary>
        public static void LinkPredecessorsAndTriggerEvent(this MsPjMain.Task t, object tsks, MsPjMain.PjTaskLinkType linkType, string lag, IEventAggregator ea)
        {
            MSPTaskUtilities.LinkDependenciesAndTriggerEvent(t, tsks, linkType, lag, ea, MSPDependencyDirection.Predecessor);
        }

        /// <summary>
        /// Successor counterpart; the only difference from LinkPredecessorsAndTriggerEvent is the
        /// direction passed to MSPTaskUtilities.
        /// </summary>
        public static void LinkSuccessorsAndTriggerEvent(this MsPjMain.Task t, object tsks, MsPjMain.PjTaskLinkType linkType, string lag, IEventAggregator ea)
        {
            MSPTaskUtilities.LinkDependenciesAndTriggerEvent(t, tsks, linkType, lag, ea, MSPDependencyDirection.Successor);
        }
        #endregion
        
        /// <summary>
        /// Returns true as soon as one assignment's ActualValue is above zero. A null task, or a
        /// task with no assignments, gives false.
        /// </summary>
        public static bool AssignmentsHaveActuals(this MsPjMain.Task t)
        {
            if (t == null)
            {
                return false; 
            }

            if (t.Assignments.Count == 0)
            {
                return false; 
            }

            // Assignments are copied with ToArray before the loop, so the loop works on a fixed
            // array rather than the live collection.
            foreach (MsPjMain.Assignment a in t.Assignments.ToArray())
            {
                // The test is strictly greater than zero, so an assignment whose actuals are
                // exactly zero does not count.
                if (a.ActualValue() > 0)
                {
                    // We want to know if assignments have actual work, actual cost, actual work over time, actual regular work, 
                    // actual remaining over time work. 
                    return true; 
                }
            }

            return false;
        }

        /// <summary>
        /// Counts what enumeration yields, one per iteration, instead of reading Count. An empty
        /// collection gives 0, and a null one throws when the foreach starts.
        /// </summary>
        public static int TrueCount(this MsPjMain.Tasks tsks)
        {
            int cnt = 0; 
            foreach(MsPjMain.Task t in tsks)
            {
                cnt++; 
            }

            return cnt; 
        }

        #region Baseline Working Functions

        /// <summary>
        /// Returns a nullable date, so a missing baseline start is null rather than a placeholder
        /// date; HasBaseline depends on this. bl is passed through unchanged to MSPTaskUtilities.
        /// </summary>
        public static DateTime? GetBaselineStart(this MsPjMain.Task t, MsPjMain.PjBaselines bl)
        {
            return MSPTaskUtilities.GetBaselineStart(t, bl); 
        }

        /// <summary>
        /// Same contract as GetBaselineStart for the finish: null means no baseline finish, and
        /// HasBaseline requires both to be present.
        /// </summary>
        public static DateTime? GetBaselineFinish(this MsPjMain.Task t, MsPjMain.PjBaselines bl)
        {
            return MSPTaskUtilities.GetBaselineFinish(t, bl); 
        }

        /// <summary>
        /// Nullable int from MSPTaskUtilities.GetBaselineDuration, so an absent value stays
        /// distinguishable from a duration of zero.
        /// </summary>
        public static int? GetBaselineDuration(this MsPjMain.Task t, MsPjMain.PjBaselines bl)
        {
            return MSPTaskUtilities.GetBaselineDuration(t, bl);
        }

        /// <summary>
        /// Nullable int from MSPTaskUtilities.GetBaselineWork; null means no value rather than zero
        /// work.
        /// </summary>
        public static int? GetBaselineWork(this MsPjMain.Task t, MsPjMain.PjBaselines bl)
        {
            return MSPTaskUtilities.GetBaselineWork(t, bl); 
        }

        /// <summary>
        /// Nullable double from MSPTaskUtilities.GetBaselineCost, so an absent baseline cost is
        /// null rather than 0.
        /// </summary>
        public static double? GetBaselineCost(this MsPjMain.Task t, MsPjMain.PjBaselines bl)
        {
            return MSPTaskUtilities.GetBaselineCost(t, bl); 
        }
        #endregion
        #endregion
    }
}
