/*
 * Maps tasks of a master project with inserted subprojects onto one integer ID range, and finds
 * the task on the far side of an external link. GetMSPSubProjectList must run first: it stores,
 * for each inserted subproject, a seed rounded down from the UniqueID of the task after its
 * summary. GetTaskUID adds the matching seed to small UniqueIDs, so it returns raw IDs until that
 * list is filled. GetExternalDependencySourceTask does not use the list.
 */
using Microsoft.Office.Interop.MSProject;
using CyraVik.Common.FileServices;
using CyraVik.Common.Logging;

using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace MSProjectUtilities.Multi_Project
{
    public interface IIntegratedProjectHelper
    {
        List<MSPSubproject> MSPSubProjects { get; set; }
        Task GetExternalDependencySourceTask(TaskDependency tDep, bool predecessor);
        void GetMSPSubProjectList(Project MasterProject);
        int GetTaskUID(Task t);
    }

    public class IntegratedProjectHelper : IIntegratedProjectHelper
    {
        private readonly ISSILogger _logger;
        /// <summary>
        /// Replaced wholesale on each GetMSPSubProjectList call; it starts empty, so GetTaskUID
        /// adds nothing before that call.
        /// </summary>
        public List<MSPSubproject> MSPSubProjects { get; set; } = new List<MSPSubproject>();

        public IntegratedProjectHelper(ISSILogger logger)
        {
            _logger = logger;
        }


        public void GetMSPSubProjectList(Project MasterProject)
        {
            var taskScaler = 0x400000; //4,194,304
            var mspSubProjects = new List<MSPSubproject>();
            if (MasterProject != null)
            {
                if (MasterProject.Subprojects.Count > 0)
                {
                    var spIDs = new List<int>();
                    foreach (Subproject sp in MasterProject.Subprojects)
                    {
                        spIDs.Add(sp.InsertedProjectSummary.UniqueID);
                    }

                    var lastProject = string.Empty;
                    foreach (Task t in MasterProject.Tasks)
                    {

                        if (t != null)
                        {
                            // Two-state scan: a summary task found in spIDs records the
                            // subproject's file name, and the next non-null task supplies that
                            // subproject's seed and resets the state.
                            if (lastProject == string.Empty)
                            {
                                if (spIDs.Contains(t.UniqueID))
                                {
                                    lastProject = FileHelper.GetFileNameWithoutExtension(t.Subproject, ".mpp");
                                }
                            }
                            else
                            {
                                // Integer division drops the low part, rounding down to a multiple
                                // of taskScaler; e.g. UniqueID 8388613 gives 2 * 4194304 =
                                // 8388608.
                                var seedValue = t.UniqueID / taskScaler * taskScaler;
                                var msp = new MSPSubproject
                                {
                                    SubprojectName = lastProject,
                                    SeedValue = seedValue
                                };
                                mspSubProjects.Add(msp);
                                lastProject = string.Empty;
                            }
                        }
                    }

                }
            }
            // Assigned even when MasterProject is null or has no subprojects, leaving an empty
            // list.
            MSPSubProjects = mspSubProjects;
        }

        public int GetTaskUID(Task t)
        {
            if (t != null)
            {
                // IDs at or above 0x400000 are returned unchanged; only smaller ones get a seed
                // added.
                if (t.UniqueID / 0x400000 >= 1)
                {
                    return t.UniqueID;
                }

                if (MSPSubProjects != null && MSPSubProjects.Any())
                {
                    var msp = MSPSubProjects.Where(sp => sp.SubprojectName == ExtentionMethods.ProjectWithoutExtension(t)).FirstOrDefault();

                    // Matches on the task's project name without extension, and with no match the
                    // seed defaults to 0: e.g. UID 5 with seed 8388608 becomes 8388613, while an
                    // unmatched task stays 5.
                    return t.UniqueID + (msp?.SeedValue ?? 0);
                }
                else
                {
                    return t.UniqueID;
                }
            }
            else
            {
                return 0;
            }
        }

        public Task GetExternalDependencySourceTask(TaskDependency tDep, bool predecessor)
        {
            List<int> taskIDs;
            Project proj;
            Task t = null;
            // For a predecessor, the candidate IDs come from the link's To task and are searched
            // in the From task's project; for a successor the roles swap.
            if (predecessor)
            {
                taskIDs = ExtentionMethods.GetExternalPredecessorsNativeUIDList(tDep.To);
                proj = ExtentionMethods.ProjectObject(tDep.From);
            }
            else
            {
                taskIDs = ExtentionMethods.GetExternalSuccessorsNativeUIDList(tDep.From);
                proj = ExtentionMethods.ProjectObject(tDep.To);
            }

            if (taskIDs.Any() && proj != null)
            {
                Task tempT = null;
                for (int i = 0; i < taskIDs.Count; i++)
                {
                    // A lookup that throws is swallowed, so one unresolved ID does not end the
                    // search.
                    try
                    {
                        tempT = proj.Tasks.UniqueID[taskIDs[i]];
                    }
                    catch (Exception)
                    {
                        //Not in current project
                    }

                    if (IsSourceTask(tDep, tempT, predecessor))
                    {
                        t = tempT;
                        break;
                    }
                }
            }
            // Null when no candidate matched, the ID list was empty or no project was found.
            return t;
        }


        /// <summary>
        /// True only when one of tempT's own dependencies has an external task on the expected end
        /// (To for a predecessor, From for a successor) and MSPUtilities.AreDependenciesTheSame
        /// judges it equal to tDep; a null tempT gives false.
        /// </summary>
        private bool IsSourceTask(TaskDependency tDep, Task tempT, bool predecessor)
        {
            if (tempT != null)
            {
                foreach (TaskDependency td in ExtentionMethods.ToArray(tempT.TaskDependencies))
                {
                    if (predecessor)
                    {
                        if (td.To.ExternalTask && MSPUtilities.AreDependenciesTheSame(tDep, td)) { return true; }
                    }
                    else
                    {
                        if (td.From.ExternalTask && MSPUtilities.AreDependenciesTheSame(tDep, td)) { return true; }
                    }
                }
            }
            return false;
        }
    }

    public class MSPSubproject
    {
        public string SubprojectName { get; set; }
        public int SeedValue { get; set; }
    }
}
