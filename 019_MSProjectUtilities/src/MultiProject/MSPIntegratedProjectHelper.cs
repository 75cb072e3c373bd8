/*
 * Maps Microsoft Project master files that contain inserted subprojects onto the integrated unique
 * IDs shown in the master, and checks and lists cross-file (external) task links.
 * RefreshSubprojectList or RefreshSubprojectList2 expands each inserted subproject and caches one
 * MSPSubproject per inserted summary, holding the subproject name and its UID seed. GetTaskUID,
 * GetResourceUID, GetSourceProjectFromUID and GetSourceUID read that cache, so a refresh must run
 * first or native IDs pass through unchanged. The external-link methods parse the
 * UniqueIDPredecessors and UniqueIDSuccessors strings and open or look up the linked files through
 * the running application. Long operations share one progress keeper, and each resets and reports
 * on it.
 */
using Microsoft.Office.Interop.MSProject;
using Exception = System.Exception;
using CyraVik.Common.FileServices;
using CyraVik.Common.Logging;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace MSProjectUtilities.MultiProject
{
    /// <summary>
    /// The instance holds state between calls: the cached subproject list and master name set by a
    /// refresh, and the progress keeper that every long-running method resets and then drives.
    /// </summary>
    public class MSPIntegratedProjectHelper : IMSPIntegratedProjectHelper, IDisposable
    {
        /// <summary>
        /// Shared by all long operations; each one sets its own Value, Max and Message, so two
        /// operations running at once would overwrite each other's progress.
        /// </summary>
        private CyraVik.Common.ProgressIndication.IProgressKeeper _progressKeeper;
        private readonly ISSILogger _logger;
        /// <summary>
        /// Integrated UIDs are treated as seed plus native UID, where the seed is a whole multiple
        /// of this value. For example, 8388613 / 4194304 = 2, so its seed is 8388608 and its native
        /// UID is 8388613 % 4194304 = 5. Any UID below this value counts as native.
        /// </summary>
        public const int BASE_UID_SEED = 4194304;

        public string MasterProjectName { get; private set; }
        /// <summary>
        /// Cache filled by the refresh methods and matched by SubprojectName in the UID lookups; it
        /// stays empty until a refresh has run.
        /// </summary>
        public List<MSPSubproject> MSPSubProjects { get; set; } = new List<MSPSubproject>();

        public MSPIntegratedProjectHelper(CyraVik.Common.ProgressIndication.IProgressKeeper progressKeeper, ISSILogger logger)
        {
            _progressKeeper = progressKeeper;
            _logger = logger;
        }

        /// <summary>
        /// Returns true only when the master has at least one subproject and either the cached
        /// master name differs from the summary task name or the cached entry count differs from
        /// the subproject count. A master with no subprojects always returns false, even if stale
        /// entries are cached.
        /// </summary>
        public bool SubprojectInfoNeedsToBeRefreshed(Microsoft.Office.Interop.MSProject.Project masterProject)
        {
            if (masterProject.Subprojects.Count > 0)
            {
                if (this.MasterProjectName != (masterProject.ProjectSummaryTask as Microsoft.Office.Interop.MSProject.Task).Name || this.MSPSubProjects.Count != masterProject.Subprojects.Count)
                {
                    return true;
                }
                else { return false; }
            }
            return false;
        }

        /// <summary>
        /// Shows a modal OK information box that warns the user that subprojects will be read and
        /// expanded; it does not start the refresh itself.
        /// </summary>
        public void NotifyUserOfSubprojectRefresh()
        {
            System.Windows.Forms.MessageBox.Show("In order to perform features of BRASATEC Tools in an Project file with inserted Subprojects, BRASATEC needs to read information about the subprojects. This process may take a few minutes depending on the size of your project file and the amount of inserted subprojects there are. All inserted subprojects will be expanded during this time also." + "\n\n" + "This process will only need to be completed once per session or any time the number of subproject files changes in the current file.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
        }

        /// <summary>
        /// Expands every inserted subproject, collects the UIDs of the inserted summary tasks, and
        /// then finds each seed by scanning the master task list in order. The scan is done by
        /// GetSubprojectInfoWithoutSelecting, so the user's selection is not changed. The cache and
        /// master name are replaced on every call, with no staleness check.
        /// </summary>
        public void RefreshSubprojectList(Microsoft.Office.Interop.MSProject.Project MasterProject)
        {

            List<MSPSubproject> subProjectList = new List<MSPSubproject>();
            this.MasterProjectName = MasterProject.ProjectSummaryTask.Name;

            Microsoft.Office.Interop.MSProject.Application app = MasterProject.GetApplication();

            _progressKeeper.Message = "Expanding subprojects....";
            _progressKeeper.Value = 0;
            // The first Max covers one step per subproject plus the initial increment. It is
            // replaced further down by the total task count, which is what the scan steps through.
            _progressKeeper.Max = MasterProject.Subprojects.Count + 2;
            _progressKeeper.IncrementProgressValue(1, "");
            int taskCount = MasterProject.Tasks.Count;
            List<int> summaryUIDs = new List<int>();

            foreach (Microsoft.Office.Interop.MSProject.Subproject subproject in MasterProject.Subprojects)
            {

                // Expands the summary so that its subtasks appear in the master's task collection
                // before the scan below walks it.
                subproject.InsertedProjectSummary.OutlineShowSubTasks();

                int tempProjTaskCount = subproject.SourceProject.Tasks.Count;
                taskCount += tempProjTaskCount;

                summaryUIDs.Add(subproject.InsertedProjectSummary.UniqueID);
                _progressKeeper.IncrementProgressValue(1, "");
            }
            // Master tasks plus each source project's tasks is the upper bound on scan steps,
            // because the scan can return early.
            _progressKeeper.Max = taskCount;

            subProjectList = GetSubprojectInfoWithoutSelecting(MasterProject, summaryUIDs);

            this.MSPSubProjects = subProjectList;
            _progressKeeper.Value = _progressKeeper.Max;
        }

        /// <summary>
        /// A two-state scan over the master tasks in outline order. Meeting an inserted summary
        /// records its UID and file name and arms needTask. The next non-null task that is not a
        /// summary gives the seed, is stored, and disarms the scan. If two summaries are adjacent,
        /// the second overwrites the first, so the first gets no entry. Blank (null) rows leave the
        /// state unchanged.
        /// </summary>
        private List<MSPSubproject> GetSubprojectInfoWithoutSelecting(Microsoft.Office.Interop.MSProject.Project MasterProject, List<int> subprojectSummaryUIDs)
        {
            int currentSubprojInsertedSummaryUID = 0;
            string currentSubprojName = string.Empty;
            List<MSPSubproject> subProjectList = new List<MSPSubproject>();
            bool needTask = false;

            _progressKeeper.Value = 0;
            _progressKeeper.Message = "Getting subproject info....";

            foreach (Microsoft.Office.Interop.MSProject.Task t in MasterProject.Tasks)
            {
                if (t != null)
                {
                    // While disarmed, every task enters this branch and only summaries change
                    // state. While armed, only another summary re-enters it; any other task falls
                    // to the else branch.
                    if (!needTask || subprojectSummaryUIDs.Contains(t.UniqueID))
                    {
                        if (subprojectSummaryUIDs.Contains(t.UniqueID))
                        {
                            needTask = true;
                            currentSubprojInsertedSummaryUID = t.UniqueID;
                            currentSubprojName = t.Subproject.GetFileNameWithoutExtension(".mpp");
                            _progressKeeper.Message = "Getting info from " + currentSubprojName + "....";
                        }
                    }
                    else
                    {
                        // Integer division drops the native part. A first subtask with UID 4194305
                        // gives 4194305 / 4194304 * 4194304 = 4194304.
                        int seedValue = t.UniqueID / BASE_UID_SEED * BASE_UID_SEED;
                        MSPSubproject sub = new MSPSubproject()
                        {
                            InsertedProjectSummaryUID = currentSubprojInsertedSummaryUID,
                            SubprojectName = currentSubprojName,
                            SeedValue = seedValue
                        };
                        subProjectList.Add(sub);
                        needTask = false;
                    }
                }
                _progressKeeper.IncrementProgressValue(1, "");
                // Stops as soon as every summary has an entry, so the rest of the task list is not
                // read.
                if (subProjectList.Count == subprojectSummaryUIDs.Count) { return subProjectList; }
            }

            return subProjectList;
        }

        /// <summary>
        /// Alternative refresh that runs only when SubprojectInfoNeedsToBeRefreshed says so. It
        /// finds each subproject's first task by selecting the inserted summary and moving the
        /// selection down one row, so it changes the active selection in the application. A null
        /// master clears the cache.
        /// </summary>
        public void RefreshSubprojectList2(Microsoft.Office.Interop.MSProject.Project MasterProject)
        {
            Stopwatch stopwatch = Stopwatch.StartNew();

            var subProjectList = new List<MSPSubproject>();

            if (MasterProject == null)
            {
                this.MSPSubProjects = subProjectList;
                return;
            }

            if (SubprojectInfoNeedsToBeRefreshed(MasterProject))
            {
                _progressKeeper.Max = MasterProject.Subprojects.Count;
                _progressKeeper.Message = "Loading subproject info....";
                this.MasterProjectName = MasterProject.ProjectSummaryTask.Name;
                Microsoft.Office.Interop.MSProject.Application app = MasterProject.GetApplication();

                //rRemember Selections
                if (app.ActiveSelection != null)
                {
                    Microsoft.Office.Interop.MSProject.Tasks tasks = app.ActiveSelection.Tasks;
                }
                List<int> summaryUIDs = new List<int>();

                _progressKeeper.Message = "Expanding subprojects....";
                // Two progress steps per subproject: one during expansion and one during the seed
                // lookup.
                _progressKeeper.Max = MasterProject.Subprojects.Count * 2;
                foreach (Microsoft.Office.Interop.MSProject.Subproject subproject in MasterProject.Subprojects)
                {
                    subproject.InsertedProjectSummary.OutlineShowSubTasks();
                    summaryUIDs.Add(subproject.InsertedProjectSummary.UniqueID);

                    _progressKeeper.IncrementProgressValue(1, "");
                }
                string currentSubprojectName = string.Empty;
                int currentSoruceProjSeedValue = MSPIntegratedProjectHelper.BASE_UID_SEED;

                _progressKeeper.Message = "Getting subproject info....";

                //This loop after seems to be the better way to go.
                //Previously, it was looking in the expanded subprojects and NOT finding the events while in the middle of the source project's events.
                //Other methods didn't give detail insight.
                foreach (int summaryUID in summaryUIDs)
                {

                    Microsoft.Office.Interop.MSProject.Task tempTask = null;
                    // A UID lookup that fails leaves tempTask null, and that subproject gets no
                    // entry.
                    try
                    {
                        tempTask = MasterProject.Tasks.UniqueID[summaryUID];
                    }
                    catch (Exception e) { }
                    // Select must succeed before SelectCellDown, because the next row is read from
                    // the current selection.
                    if (tempTask != null && tempTask.Select())
                    {
                        currentSubprojectName = tempTask.Subproject.GetFileNameWithoutExtension(".mpp");

                        app.SelectCellDown();
                        tempTask = app.FirstSelectedTask();
                        // If the row below is another inserted summary, the subproject has no
                        // visible first task and is skipped, so no seed is recorded for it.
                        if (!summaryUIDs.Contains(tempTask.UniqueID))
                        {
                            // The divisor equals BASE_UID_SEED, so this rounds down in the same
                            // way as the scan version: UID 12582917 gives seed 12582912.
                            int seedValue = tempTask.UniqueID / currentSoruceProjSeedValue * currentSoruceProjSeedValue;
                            MSPSubproject sub = new MSPSubproject()
                            {
                                InsertedProjectSummaryUID = summaryUID,
                                SubprojectName = currentSubprojectName,
                                SeedValue = seedValue
                            };
                            subProjectList.Add(sub);
                            currentSubprojectName = string.Empty;
                        }
                    }

                    _progressKeeper.IncrementProgressValue(1, "");
                }

                this.MSPSubProjects = subProjectList;
            }


            stopwatch.Stop();
        }

        /// <summary>
        /// Converts a task's native UID into the integrated form. Returns 0 for null. A UID of
        /// 4194304 or more is returned as is. Otherwise the seed of the first cached subproject
        /// whose name matches the task's project name is added. With a seed of 8388608, native UID
        /// 5 becomes 8388613. If there is no match or the cache is empty, the native UID is
        /// returned.
        /// </summary>
        public int GetTaskUID(Microsoft.Office.Interop.MSProject.Task t)
        {
            if (t == null) { return 0; }
            if (t.UniqueID / BASE_UID_SEED >= 1) { return t.UniqueID; }
            else if (this.MSPSubProjects != null && this.MSPSubProjects.Any())
            {
                // Matching is by file name without extension, so two subprojects sharing a name
                // both resolve to the first cached seed.
                int seed = this.MSPSubProjects.FirstOrDefault(sp => sp.SubprojectName == t.ProjectWithoutExtension())?.SeedValue ?? 0;
                return t.UniqueID + seed;
            }

            return t.UniqueID;
        }

        /// <summary>
        /// Same mapping as GetTaskUID, applied to resources: 0 for null, values already at or above
        /// the seed size returned unchanged, and otherwise the matching subproject's seed added, or
        /// 0 when nothing matches.
        /// </summary>
        public int GetResourceUID(Microsoft.Office.Interop.MSProject.Resource r)
        {
            if (r == null) { return 0; }
            if (r.UniqueID / BASE_UID_SEED >= 1) { return r.UniqueID; }
            else if (this.MSPSubProjects != null && this.MSPSubProjects.Any())
            {
                var seeds = this.MSPSubProjects.Where(sp => sp.SubprojectName == r.ProjectWithoutExtension());
                var sub = seeds.FirstOrDefault();
                return r.UniqueID + (sub == null ? 0 : sub.SeedValue);
            }

            return r.UniqueID;
        }

        /// <summary>
        /// Finds the real task behind an external link. When predecessor is true, tDep.From is the
        /// external placeholder and tDep.To is the local task; when false, the sides are reversed.
        /// Returns null when the link's project cannot be resolved, or when no candidate task
        /// carries a matching link back.
        /// </summary>
        public Microsoft.Office.Interop.MSProject.Task GetExternalDependencySourceTask(Microsoft.Office.Interop.MSProject.TaskDependency tDep, bool predecessor)
        {
            if (tDep == null) { return null; }

            // Path information is read from the local side of the link, not from the placeholder.
            List<TaskUniqueIDAndProjectPath> extTaskPaths = predecessor ? tDep.To.GetExternalPredecessorsInfo() : tDep.From.GetExternalSuccessorsInfo();

            //If we can't get the external dependency source info (ie there's nothing after/before the < . mpp >), then the external task is the source task (ie this/these link(s) point to tasks that exist)
            if (extTaskPaths == null || extTaskPaths.Count == 0)
            {
                // With no path information, the placeholder itself is returned as the source.
                if (!predecessor) { return tDep.To; }
                else return tDep.From;
            }

            //Getting here means that the FieldID53 (ExternalTaskName) contains additional information on the source of the external dependency.
            var tempPrj = predecessor ? tDep.From.ProjectObject() : tDep.To.ProjectObject();
            if (tempPrj == null) { return null; }


            var tempUIDs = new List<int>();
            // A single entry is used without checking its path. With several entries, only those
            // whose path (without .mpp) equals the external project's full name, ignoring case,
            // are kept.
            if (extTaskPaths.Count == 1)
            {
                tempUIDs.Add(extTaskPaths[0].UniqueID);
            }
            else
            {
                tempUIDs = extTaskPaths.Where(x => string.Equals(x.ProjectPath.GetFilePathWithoutExtention(".mpp"), tempPrj.FullNameWithoutExtension(), StringComparison.OrdinalIgnoreCase)).Select(x => x.UniqueID).ToList();
            }

            foreach (var tempUID in tempUIDs)
            {
                try
                {
                    // A UID that is not present in the external project raises a COMException,
                    // which is swallowed so that the next candidate is tried.
                    var tempT = tempPrj.Tasks.UniqueID[tempUID];

                    if (tempT != null && IsSourceTask(tDep, tempT, predecessor))
                    {
                        return tempT;
                    }
                }
                catch (COMException e)
                {
                }
            }

            return null;
        }

        /// <summary>
        /// Confirms a candidate by looking for one of its links whose other end is an external
        /// placeholder and which AreDependenciesTheSame judges equal to tDep. When predecessor is
        /// true, the candidate should be a predecessor, so the link's To side is the side checked.
        /// </summary>
        private bool IsSourceTask(Microsoft.Office.Interop.MSProject.TaskDependency tDep, Microsoft.Office.Interop.MSProject.Task tempT, bool predecessor)
        {
            if (tempT == null || tDep == null) { return false; }

            foreach (TaskDependency t in tempT.TaskDependencies.ToArray())
            {
                var tDepOther = predecessor ? t.To : t.From;

                if (tDepOther.ExternalTask && MSPDependencyUtilities.AreDependenciesTheSame(tDep, t)) { return true; }
            }

            return false;
        }

        /// <summary>
        /// Same check as IsSourceTask, but the comparison uses only DependenciesHaveSameProperties.
        /// </summary>
        private bool IsSourceTask2(Microsoft.Office.Interop.MSProject.TaskDependency tDep, Microsoft.Office.Interop.MSProject.Task tempT, bool predecessor)
        {
            if (tempT == null || tDep == null) { return false; }
            foreach (TaskDependency t in tempT.TaskDependencies.ToArray())
            {
                var tDepOther = predecessor ? t.To : t.From;

                if (tDepOther.ExternalTask && MSPDependencyUtilities.DependenciesHaveSameProperties(tDep, t)) { return true; }
            }

            return false;
        }

        /// <summary>
        /// returns the task that is the external source
        /// </summary>
        private ExternalTaskSourceInfo GetExternalTaskSourceInfo(Microsoft.Office.Interop.MSProject.TaskDependency tDep, bool predecessor)
        {
            // Returns the source task together with a reason code. NoIssue is returned when there
            // is no path information. ProjectCouldNotBeFound is returned when the external project
            // is null. TaskCouldNotBeFound is returned when no candidate UID resolves to a task.
            // TaskNameDoesntMatch is returned when a link matches on properties, dates and
            // projects but not on task names.
            var returnInfo = new ExternalTaskSourceInfo();
            returnInfo.ExternalTask = predecessor ? tDep.From : tDep.To;

            List<TaskUniqueIDAndProjectPath> extTaskPaths = predecessor ? tDep.To.GetExternalPredecessorsInfo() : tDep.From.GetExternalSuccessorsInfo();

            //If we can't get the external dependency source info (ie there's nothing after/before the < . mpp >), then the external task is the source task (ie this/these link(s) point to tasks that exist)
            if (extTaskPaths == null || extTaskPaths.Count == 0)
            {
                returnInfo.SourceTask = returnInfo.ExternalTask;
                returnInfo.Issue = InvalidExternalDependencyReason.NoIssue;
                return returnInfo;
            }

            //Getting here means that the FieldID53 (ExternalTaskName) contains additional information on the source of the external dependency.
            var externalProj = predecessor ? tDep.From.ProjectObject() : tDep.To.ProjectObject();

            if (externalProj == null) { returnInfo.Issue = InvalidExternalDependencyReason.ProjectCouldNotBeFound; return returnInfo; }

            var tempUIDs = new List<int>();
            if (extTaskPaths.Count == 1)
            {
                tempUIDs.Add(extTaskPaths[0].UniqueID);
            }
            else
            {
                tempUIDs = extTaskPaths.Where(x => string.Equals(x.ProjectPath.GetFilePathWithoutExtention(".mpp"), externalProj.FullNameWithoutExtension(), StringComparison.OrdinalIgnoreCase)).Select(x => x.UniqueID).ToList();
            }

            // foundT becomes true once any candidate task exists. If tasks exist but none has a
            // matching link, SourceTask stays null and Issue keeps the value it had at
            // construction.
            bool foundT = false;
            foreach (var tempUID in tempUIDs)
            {
                try
                {
                    var tempT = externalProj.Tasks.UniqueID[tempUID];

                    if (tempT == null) { continue; }
                        foundT = true;

                        foreach (TaskDependency t in tempT.TaskDependencies.ToArray())
                        {
                            var tDepOther = predecessor ? t.To : t.From;

                            // The negated comparison is simply the placeholder check, ExternalTask
                            // being true. All three comparisons must hold before the name
                            // comparison decides which result to report.
                            if (!(tDepOther.ExternalTask == false) && MSPDependencyUtilities.DependenciesHaveSameProperties(tDep, t) && MSPDependencyUtilities.DependenciesHaveSameDates(tDep, t) && MSPDependencyUtilities.DependenciesHaveSameProjects(tDep, t))
                            {
                                if (!MSPDependencyUtilities.DependenciesHaveSameTaskNames(tDep, t))
                                {
                                    returnInfo.SourceTask = tempT;
                                    returnInfo.Issue = InvalidExternalDependencyReason.TaskNameDoesntMatch;
                                    return returnInfo;
                                }
                                returnInfo.SourceTask = tempT;
                                returnInfo.Issue = InvalidExternalDependencyReason.NoIssue;
                                return returnInfo;
                            }
                        }
                    }
                catch (COMException e)
                {
                }
            }
            if (!foundT)
            {
                returnInfo.Issue = InvalidExternalDependencyReason.TaskCouldNotBeFound;
            }

            return returnInfo;
        }

        /// <summary>
        /// Resolves which project owns an integrated UID. Any UID below the seed size, or an empty
        /// cache, maps to the master. Otherwise the seed is rebuilt and matched to a cached entry.
        /// First throws InvalidOperationException when no entry has that seed.
        /// </summary>
        public Microsoft.Office.Interop.MSProject.Project GetSourceProjectFromUID(Microsoft.Office.Interop.MSProject.Project MasterProject, int integratedUID)
        {
            if (this.MSPSubProjects?.Any() == false) { return MasterProject; }

            int seedValue = integratedUID / BASE_UID_SEED;
            if (seedValue == 0) { return MasterProject; }

            int subprojectSeed = seedValue * BASE_UID_SEED;
            var subProj = this.MSPSubProjects.First(sp => sp.SeedValue == subprojectSeed);

            // The cache holds only the inserted summary UID, so the live Subproject object is
            // found again by comparing against that UID.
            foreach (Microsoft.Office.Interop.MSProject.Subproject s in MasterProject.Subprojects)
            {
                if (s.InsertedProjectSummary.UniqueID == subProj.InsertedProjectSummaryUID)
                {
                    return s.SourceProject;
                }
            }

            return MasterProject;
        }

        /// <summary>
        /// Returns the native part of an integrated UID, for example 8388613 % 4194304 = 5. An
        /// exact multiple such as 8388608 leaves remainder 0 and is returned unchanged. Values
        /// below the seed size are already native and come back as they are.
        /// </summary>
        public int GetSourceUID(int integratedUID)
        {
            if (this.MSPSubProjects?.Any() == false) { return integratedUID; }

            int uid = integratedUID % BASE_UID_SEED;
            if (uid == 0) { return integratedUID; }
            return uid;
        }

        /// <summary>
        /// Checks every non-external task of the master for external links that point to UIDs
        /// missing from their target file. Progress is shown only when requested, yet Value is
        /// always set to Max at the end.
        /// </summary>
        public IEnumerable<I_InvalidExternalTaskReference> GetInvalidExternalTaskReferences(Microsoft.Office.Interop.MSProject.Project masterPrj, bool showProgress)
        {
            var bads = new List<I_InvalidExternalTaskReference>();

            Task[] taskArray = masterPrj.GetTaskArray(OperationOption.AllTasks);

            if (showProgress)
            {
                _progressKeeper.Value = 0;
                _progressKeeper.Max = taskArray.Length;
                _progressKeeper.Message = "Checking external tasks validity...";
            }

            foreach (var t in taskArray)
            {
                if (showProgress)
                {
                    _progressKeeper.IncrementProgressValue(1, "");
                }

                if (t != null && !t.ExternalTask)
                {
                    bads.AddRange(GetInvalidExternalTaskReferences(t, masterPrj));
                }
            }
            _progressKeeper.Value = _progressKeeper.Max;

            return bads;
        }
        /// <summary>
        /// Placeholder tasks return an empty list. So does any task whose predecessor and successor
        /// strings both lack an external marker, which avoids resolving projects when there is
        /// nothing to check. The integrated UID and project name are computed once and shared by
        /// both directions.
        /// </summary>
        public IEnumerable<I_InvalidExternalTaskReference> GetInvalidExternalTaskReferences(Microsoft.Office.Interop.MSProject.Task t, Microsoft.Office.Interop.MSProject.Project prj = null)
        {
            var returnList = new List<I_InvalidExternalTaskReference>();
            if (t == null) { return returnList; }
            if (t.ExternalTask) { return returnList; }//This / these will probably HAVE invalid references, but it's given benefit of doubt and not checked here.

            string preds = t.UniqueIDPredecessors;
            string sucs = t.UniqueIDSuccessors;

            if (!StringContainsExternalMarker(preds) && !StringContainsExternalMarker(sucs))
            {
                return returnList;
            }

            if (prj == null) { prj = t.ProjectObject(); }

            var uid = GetTaskUID(t);
            var projName = t.ProjectWithoutExtension();

            returnList.AddRange(GetInvalidExternalTaskReferences(prj, uid, projName, preds, MSPDependencyDirection.Predecessor));
            returnList.AddRange(GetInvalidExternalTaskReferences(prj, uid, projName, sucs, MSPDependencyDirection.Successor));

            return returnList;
        }
        /// <summary>
        /// Checks one comma-separated dependency string. Each external entry is split at its last
        /// backslash: for X:\dir\Sub.mpp\12FS the path is X:\dir\Sub.mpp, the name is Sub, and 12FS
        /// is handed to GetDependencyIDInt. Entries without a marker are ignored.
        /// </summary>
        private IEnumerable<I_InvalidExternalTaskReference> GetInvalidExternalTaskReferences(Microsoft.Office.Interop.MSProject.Project prj, int linkedIntoTaskIntegratedUID, string linkedIntoTaskProject, string tDepString, MSPDependencyDirection depDir)
        {
            var returnList = new List<I_InvalidExternalTaskReference>();

            string[] uidPair = tDepString.Split(',');

            Microsoft.Office.Interop.MSProject.Application app = prj.GetApplication();

            foreach (string s in uidPair)
            {
                if (StringContainsExternalMarker(s))
                {
                    int index = s.LastIndexOf('\\');
                    string externPrjFilePath = s.Substring(0, index);
                    string externPrjName = externPrjFilePath.GetFileNameWithoutFilePath();
                    externPrjName = externPrjName.GetFileNameWithoutExtension(".mpp");

                    int nonExistantUID = MSPDependencyUtilities.GetDependencyIDInt(s.Substring(index + 1));

                    Microsoft.Office.Interop.MSProject.Project extPrj = null;
                    // The indexer throws when no open project has that name, and the file is then
                    // opened from the parsed path.
                    try
                    {
                        extPrj = app.Projects[externPrjName];
                    }
                    catch (Exception)
                    {
                        extPrj = app.OpenProjectFile(externPrjFilePath, true);
                    }

                    // The lookup result is unused; only whether it throws matters. A throw means
                    // the UID is missing, so it is logged and recorded with both the native and
                    // integrated UIDs of the linking task.
                    try
                    {
                        var tempT = extPrj.Tasks.UniqueID[nonExistantUID];
                    }
                    catch (Exception e)
                    {
                        _logger.Log("UID " + nonExistantUID + " not found in " + externPrjName);

                        var invalidRef = new InvalidExternalTaskReference()
                        {
                            Project = externPrjName,
                            NonExistantUniqueID = nonExistantUID,
                            BaseUniqueIdOfTaskLinkedInto = GetSourceUID(linkedIntoTaskIntegratedUID),
                            IntegratedUniqueIdOfTaskLinkedInto = linkedIntoTaskIntegratedUID,
                            ProjectOfTaskLinkedInto = linkedIntoTaskProject,
                            LinkedAsPredecessor = depDir == MSPDependencyDirection.Predecessor,
                            LinkedAsSuccessor = depDir == MSPDependencyDirection.Successor
                        };
                        returnList.Add((I_InvalidExternalTaskReference)invalidRef);
                    }
                }
            }

            return returnList;
        }

        /// <summary>
        /// Saves every subproject's source file into the directory, points each inserted subproject
        /// at its new copy, and only then saves the master, so the saved master refers to the
        /// copies. A null master or a blank directory does nothing, and a missing directory is
        /// created first.
        /// </summary>
        public void SaveLinkedMasterProjectAs(Microsoft.Office.Interop.MSProject.Project masterProject, string directory)
        {

            if (masterProject == null) { return; }
            if (string.IsNullOrWhiteSpace(directory)) { return; }

            try
            {
                // Invalid path text throws here, before any file is written.
                directory = Path.GetFullPath(directory);
            }
            catch (Exception e)
            {
                throw;
            }

            if (!Directory.Exists(directory)) { Directory.CreateDirectory(directory); }

            _progressKeeper.Value = 0;

            try
            {
                _progressKeeper.Max = masterProject.Subprojects.Count + 1;
                foreach (Microsoft.Office.Interop.MSProject.Subproject s in masterProject.Subprojects)
                {
                    string newPath = SaveProjectAs(directory, s.SourceProject);
                    s.Path = newPath;
                }
                SaveProjectAs(directory, masterProject);
            }
            catch (Exception e)
            {
                // Save failures are logged with their stack trace and rethrown. Files saved before
                // the failure stay saved, and their paths stay updated.
                _logger.Log(e.Message);
                _logger.Log(e.StackTrace);
                throw;
            }
            _progressKeeper.Value = _progressKeeper.Max;
        }
        /// <summary>
        /// Builds directory\name.mpp from the project name without its extension, saves in MPP
        /// format, advances progress by one, and returns the path so the caller can repoint the
        /// subproject.
        /// </summary>
        private string SaveProjectAs(string directory, Microsoft.Office.Interop.MSProject.Project prj)
        {
            var newPath = prj.NameWithoutExtension();

            _progressKeeper.Message = "Saving " + newPath + "...";

            newPath += ".mpp";
            newPath = Path.Combine(directory, newPath);

            prj.SaveAs(newPath, PjFileFormat.pjMPP);

            _progressKeeper.IncrementProgressValue(1, "");
            return newPath;
        }

        /// <summary>
        /// Lists external links touching master tasks. When the external task is a predecessor, an
        /// entry is always added, carrying the source lookup result and validity. When it is a
        /// successor, an entry is added only if no source task is found, and it is then marked
        /// invalid with ProjectCouldNotBeFound.
        /// </summary>
        public IEnumerable<ExternalDependency> GetMasterProjectExternalDependencies(Microsoft.Office.Interop.MSProject.Project masterPrj, bool showProgress)
        {
            var returnList = new List<ExternalDependency>();

            Task[] taskArray = masterPrj.GetTaskArray(OperationOption.AllTasks);

            if (showProgress)
            {
                _progressKeeper.Value = 0;
                _progressKeeper.Max = taskArray.Length;
                _progressKeeper.SetMessage("Analyzing external dependencies...");
            }

            Microsoft.Office.Interop.MSProject.Application app = masterPrj.GetApplication();

            Stopwatch sw = Stopwatch.StartNew();
            foreach (var t in taskArray)
            {
                if (showProgress)
                {
                    _progressKeeper.IncrementProgressValue(1, "");
                }

                // Because && binds tighter than ||, a task is skipped if it is null, is itself a
                // placeholder, or has a marker in neither its predecessor nor its successor
                // string.
                if (!(t == null || t.ExternalTask || !StringContainsExternalMarker(t.UniqueIDPredecessors) && !StringContainsExternalMarker(t.UniqueIDSuccessors)))
                {
                    var masterPrj2 = t.ProjectObject();
                    foreach (TaskDependency tDep in t.TaskDependencies.ToArray())
                    {
                        var from = tDep.From;
                        var to = tDep.To;

                        if (from.ExternalTask)
                        {
                            ExternalTaskSourceInfo sourceInfo = GetExternalTaskSourceInfo(tDep, true);
                            // FromName becomes "<Unknown>" on a name mismatch, and IsValid holds
                            // only for NoIssue. The From and master UID fields stay null when no
                            // source task was found.
                            returnList.Add(new ExternalDependency()
                            {
                                DrivingSlack = tDep.DrivingSlack(),
                                ExternalTaskSide = MSPDependencyDirection.Predecessor,
                                ExternalTask = from,
                                ExternalTaskUniqueID = from.UniqueID,
                                FromProjectFilePath = from.Project,
                                FromPercentComplete = from.PercentComplete,
                                ToNativeUniqueID = t.UniqueID,
                                ToMasterUniqueID = GetTaskUID(t),
                                ToPercentComplete = t.PercentComplete,
                                To = to,
                                ToName = to.Name,
                                ToProjectFilePath = masterPrj2.FullName,
                                Type = tDep.Type,
                                Lag = tDep.Lag,
                                LagType = tDep.LagType,
                                From = sourceInfo.SourceTask,
                                FromNativeUniqueID = sourceInfo.SourceTask == null ? (int?)null : sourceInfo.SourceTask.UniqueID,
                                FromMasterUniqueID = sourceInfo.SourceTask == null ? (int?)null : GetTaskUID(sourceInfo.SourceTask),
                                Issue = sourceInfo.Issue,
                                FromName = sourceInfo.Issue == InvalidExternalDependencyReason.TaskNameDoesntMatch ? "<Unknown>" : from.Name,
                                IsValid = sourceInfo.Issue == InvalidExternalDependencyReason.NoIssue
                            });
                        }
                        else
                        {
                            if (to.ExternalTask)
                            {
                                // A successor link whose source task resolves is not listed at
                                // all; only unresolved ones produce an entry.
                                if (GetExternalTaskSourceInfo(tDep, false).SourceTask == null)
                                {
                                    returnList.Add(new ExternalDependency()
                                    {
                                        DrivingSlack = tDep.DrivingSlack(),
                                        ExternalTaskSide = MSPDependencyDirection.Successor,
                                        ExternalTask = to,
                                        ExternalTaskUniqueID = to.UniqueID,
                                        From = t,
                                        FromProjectFilePath = masterPrj2.FullName,
                                        FromNativeUniqueID = t.UniqueID,
                                        FromMasterUniqueID = GetTaskUID(t),
                                        FromName = t.Name,
                                        FromPercentComplete = t.PercentComplete,
                                        To = null,
                                        ToProjectFilePath = to.Project,
                                        ToNativeUniqueID = null,
                                        ToMasterUniqueID = null,
                                        ToName = to.Name,
                                        ToPercentComplete = to.PercentComplete,
                                        Type = tDep.Type,
                                        Lag = tDep.Lag,
                                        LagType = tDep.LagType,
                                        IsValid = false,
                                        Issue = InvalidExternalDependencyReason.ProjectCouldNotBeFound
                                    });
                                }
                            }
                        }
                    }
                }
            }
            sw.Stop();

            return returnList;
        }

        /// <summary>
        /// Drops the progress keeper and the cache. Any later call that reports progress would
        /// dereference null, so call this only when the helper is no longer needed.
        /// </summary>
        public void Dispose()
        {
            this._progressKeeper = null;
            this.MSPSubProjects?.Clear();
            this.MSPSubProjects = null;
        }

        /// <summary>
        /// True when the text contains ".mpp" or "&lt;&gt;" anywhere, ignoring case; null, empty or
        /// whitespace text gives false. A plain local list such as "3,7" has neither marker.
        /// </summary>
        public static bool StringContainsExternalMarker(string s)
        {
            if (!string.IsNullOrWhiteSpace(s))
            {
                if (s.IndexOf(".mpp", StringComparison.OrdinalIgnoreCase) >= 0 || s.IndexOf("<>", StringComparison.OrdinalIgnoreCase) >= 0)
                {
                    return true;
                }
            }
            return false;
        }
    }
}
