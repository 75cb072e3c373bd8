/*
 * Scans every task of a Microsoft Project project and builds Handoff records from the normal,
 * non-summary tasks that carry a handoff code and whose giver or receiver flag field reads "Yes".
 * The three public getters differ only in which flags they accept, and all of them route through
 * GetHandoffs. The field names come from BaseOptions, which the base constructor sets. When
 * tracking is on, the injected progress keeper is reset and then advanced once per task.
 */
using CyraVik.Common.ProgressIndication;
using System.Collections.Generic;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Task = Microsoft.Office.Interop.MSProject.Task;

namespace TalteRo.MultiProject
{

	public class MultiProjectHandoffGeneral : MultiProjectToolBase, IMultiProjectHandoffGeneral
    {

        private readonly IProgressKeeper _progressKeeper;

		public MultiProjectHandoffGeneral(IMultiProjectHandoffSettings baseOptions, IProgressKeeper progressKeeper) : base(baseOptions) {
            _progressKeeper = progressKeeper;
        }

        /// <summary>
        /// Accepts a task when either its giver flag or its receiver flag is "Yes".
        /// </summary>
        public List<Handoff> GetAllHandoffs(Project prj, bool trackProgress=false) {
            return GetHandoffs(prj, HandoffGetType.All, trackProgress);
        }
        public List<Handoff> GetGivers(Project prj, bool trackProgress = false) {
            return GetHandoffs(prj, HandoffGetType.Givers, trackProgress);
        }
        public List<Handoff> GetReceivers(Project prj, bool trackProgress = false) {
            return GetHandoffs(prj, HandoffGetType.Receivers, trackProgress);
        }


        /// <summary>
        /// The flag test is an exact, case-sensitive string comparison, so a value such as "yes" or
        /// "True" does not select a task.
        /// </summary>
        private List<Handoff> GetHandoffs(Project prj, HandoffGetType getType, bool trackProgress = false){

            var handoffs = new List<Handoff>();

            var prjTasks = MSPTaskUtilities.GetTaskArray(prj, OperationOption.AllTasks); //Send over the project
            // Max is the full task count, including tasks the filter skips, so the increment below
            // runs for every task and ends at Max.
            if (trackProgress == true) {
                _progressKeeper.Value = 0;
                _progressKeeper.Max = prjTasks.Length;
                _progressKeeper.Message = "Analyzing handoff data...";
            }

            foreach (Task tsk in prjTasks){
                if (MSPTaskUtilities.IsTaskNormalNonSummary(tsk) && !string.IsNullOrWhiteSpace(tsk.GetField(BaseOptions.HandoffCodeField))) {

                    var addTask = false;

                    switch (getType) {
                        case HandoffGetType.Givers:
                            addTask = tsk.GetField(BaseOptions.GiverFlagField) == "Yes";
                            break;
                        case HandoffGetType.Receivers:
                            addTask = tsk.GetField(BaseOptions.ReceiverFlagField) == "Yes";
                            break;
                        case HandoffGetType.All:
                            var isGiverFlag = tsk.GetField(BaseOptions.GiverFlagField) == "Yes";
                            var isRecieverFlag = tsk.GetField(BaseOptions.ReceiverFlagField) == "Yes";
                            if (isGiverFlag || isRecieverFlag) {addTask = true;}
                            break;

                    }

                    if (addTask == true) {
                        // A task with several codes adds several entries, so the list can be
                        // longer than the number of matching tasks.
                        handoffs.AddRange(CreateHandoffs(tsk));
                    }
                }
                
                if (trackProgress == true) {
                    _progressKeeper.IncrementProgressValue(1);
                }
            }

            return handoffs;
        }

        /// <summary>
        /// Each handoff copies both flags, so a task flagged as giver and receiver yields entries
        /// marked as both even when fetched through GetGivers. For example, the code "A1, B2"
        /// yields two handoffs, "A1" and "B2", after trimming.
        /// </summary>
        private Handoff[] CreateHandoffs(Task t) {

            var handoffs = new List<Handoff>();
            var isGiver = t.GetField(BaseOptions.GiverFlagField) == "Yes";
            var isReceiver = t.GetField(BaseOptions.ReceiverFlagField) == "Yes";

            var HandoffCodes = t.GetField(BaseOptions.HandoffCodeField).Split(',');
            foreach(var code in HandoffCodes) {
                handoffs.Add(new Handoff(code.Trim(), isGiver, isReceiver, t));
            }

            return handoffs.ToArray();
        }
    }
}
