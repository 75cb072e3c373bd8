using Exception = System.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Office.Interop.MSProject;
using CyraVik.Common.ProgressIndication;
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using TalteRo.MultiProject.Models;
using Prism.Mvvm;
using CyraVik.Common.FileServices;

namespace TalteRo.MultiProject.Tools
{
    public partial class ExternalDependencyConverter : BindableBase
    {
        private string _tempHandoffCode;
        public string TempHandoffCode
        {
            get { return _tempHandoffCode; }
            set { SetProperty(ref _tempHandoffCode, value); }
        } 
        readonly IMultiProjectHandoffSettings _handoffSettings;

        private Dictionary<string, LinkedSubprojectConversionInfo> _subprojectInfo;
        private char _handoffPrefixDelimiter;
        private int _handoffNumberOfDigits;
        private bool _incrementHandoffCode;
        private ExternalLinksConversionResult _conversionResult;

        public ExternalDependencyConverter(IMSPIntegratedProjectHelper mph,
            IMultiProjectHandoffSettings handoffSettings,
            IProgressKeeper pk)
        {
            this._mph = mph;
            this._handoffSettings = handoffSettings;
            _pk = pk;

            PropertyChanged += ExternalDependencyConverter_PropertyChanged;
        }

        private void ExternalDependencyConverter_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(TempHandoffCode))
            {
                string[] needToFix = new[] { "IMP-002", "BCA-002" };
                needToFix.Contains(TempHandoffCode);
            }
        }

        private IProgressKeeper _pk;

        public ExternalLinksConversionResult ConvertExternalDependencies(Project masterProject, Dictionary<string, LinkedSubprojectConversionInfo> subprojectInfo, 
            char handoffPrefixDelimiter, int handoffNumberDigits)
        {
            _conversionResult = new ExternalLinksConversionResult();

            // Find all of the tasks with external links
            var tasksWithExternalLinks = GetTasksWithExternalLinks(masterProject);
            // Only tasks that have external successors are converted; tasks that only receive are
            // reached through the giver's successor map, or through the receiver pass below.
            tasksWithExternalLinks.Where(x => x.ExternalPredecessors.Count > 0 && x.ExternalSuccessors.Count > 0).ToList();
            if (!tasksWithExternalLinks.Any())
            { return _conversionResult; }

            // Set up progress keeping
            _pk.Value = 0;
            // Set to one tick per candidate task plus one closing tick. This replaces the total
            // that AddProjectExternallyLinkedTasksToDictionary accumulated during the scan.
            _pk.Max = tasksWithExternalLinks.Count + 1;
            _pk.Message = "Converting external links to Handoffs...";

            // Get the subproject abbreviations and set the current handoff numbers
            this._subprojectInfo = subprojectInfo;
            _handoffNumberOfDigits = handoffNumberDigits;
            _handoffPrefixDelimiter = handoffPrefixDelimiter;

            HashSet<int> convertedExternalTaskIDs = new HashSet<int>();

            // Need to handle each task accordingly.
            foreach (ExternallyLinkedTaskInfo taskWithExternalLinks in tasksWithExternalLinks)
            {
                _pk.IncrementProgressValue(1, "");

                // has this one already been converted as a receiver?
                if (convertedExternalTaskIDs.Contains(taskWithExternalLinks.TaskIntegratedUniqueID))
                { continue; }

                bool hasExtSucc = taskWithExternalLinks.ExternalSuccessors.Count > 0;
                bool hasExtPred = taskWithExternalLinks.ExternalPredecessors.Count > 0;

                // Can on convert this task if it has external successors
                if (!hasExtSucc)
                { continue; }

                // set the handoff prefix value to the current project
                TempHandoffCode = BuildHandoffCode(taskWithExternalLinks.ProjectName);

                // Set this up for the incrementing of the Handoff code to account for us needing one group per each
                _incrementHandoffCode = false;

                // Create a giver milestone for each subproject that has a receiver
                CreateFSHandoffs(taskWithExternalLinks);
                // The order matters. CreateFSHandoffs has to run first because it is the step that
                // may flag the giver and set _incrementHandoffCode; the steps after it read that
                // flag to decide whether to start a new code.
                CreateSSHandoffs(taskWithExternalLinks);
                CreateFFHandoffs(taskWithExternalLinks);
                CreateSFHandoffs(taskWithExternalLinks);

                // Delete the successor task links
                DeleteExternalTasksFromTaskGroup(taskWithExternalLinks.TaskObj.SuccessorTasks, taskWithExternalLinks.TaskObj.ProjectObject());

                _incrementHandoffCode = false;

                // The second pass runs only for a giver that has exactly one external successor
                // and no external predecessors.
                if (taskWithExternalLinks.ExternalSuccessors.Count() > 1 || hasExtPred)
                { continue; }

                // The variable is named giver, but it holds the single external successor. Its
                // other external predecessors are the candidates in the loop below.
                ExternallyLinkedTaskInfo giver = taskWithExternalLinks.ExternalSuccessors.First().Value.To;

                // receivers not givers move on
                if (giver.ExternalSuccessors.Count > 0)
                { continue; }

                foreach (var receiverDep in giver.ExternalPredecessors.Values)
                {
                    ExternallyLinkedTaskInfo receiver = receiverDep.From;
                    if (receiver.TaskIntegratedUniqueID == taskWithExternalLinks.TaskIntegratedUniqueID)
                    { continue; }

                    if (receiver.ProjectName != taskWithExternalLinks.ProjectName)
                    { continue; }

                    // only hand off if the receiver connects exclusively to the current giver, if it has other dependencies it may need to be "received" by them too
                    if (receiver.ExternalSuccessors.Count == 1 && receiver.ExternalPredecessors.Count == 0)
                    {
                        ExternalDependencyInfo extPredInfo = receiver.ExternalSuccessors.First().Value;

                        Project handoffProject = receiverDep.From.TaskObj.ProjectObject();


                        int giverDepTaskID = receiver.TaskObj.ID;
                        PjTaskLinkType giverDepLinkType = extPredInfo.LinkType;
                        string giverDepLag = receiverDep.LagString;
                        HandoffType handoffLinkType = HandoffType.Giver;
                        Task taskThatNeedsLinkToMilestone = receiver.TaskObj;

                        string milestoneName = $"Give {TempHandoffCode} - {receiver.TaskIntegratedUniqueID}";

                        bool needToCreateGiverDepMilestone = true;

                        switch (extPredInfo.LinkType)
                        {
                            #region Links
                            case PjTaskLinkType.pjFinishToFinish:
                                // The giver handoff milestone needs to go on the giver's project and the predecessor task is the receiver project's project summary task (ID -1)
                                handoffProject = giver.TaskObj.ProjectObject();
                                // An ID of 0 makes CreateHandoffMilestone append the milestone at
                                // the end of the project, not insert it after a task.
                                giverDepTaskID = 0;
                                milestoneName = $"Receive {TempHandoffCode} - {giver.ProjectName}";
                                taskThatNeedsLinkToMilestone = giver.TaskObj;
                                handoffLinkType = HandoffType.Receiver;

                                break;

                            case PjTaskLinkType.pjFinishToStart:
                                // If there is a FS receiver, then the receiver will get a normal handoff and I need to flag the predecessor task as a giver handoff also
                                // The giver handoff milestone will go on the predecessor project
                                if (string.IsNullOrWhiteSpace(receiverDep.LagString))
                                {
                                    // flag the predecessor task.
                                    Task flaggedHandoff;
                                    FlagHandoff(receiver.TaskObj, HandoffType.Giver, out flaggedHandoff);
                                    SetHandoffCode(flaggedHandoff, TempHandoffCode);
                                    if (receiver.TaskObj != flaggedHandoff)
                                    { LogCreatedHandoffMilestone(flaggedHandoff, HandoffType.Giver); }

                                    needToCreateGiverDepMilestone = false;
                                }
                                break;

                            case PjTaskLinkType.pjStartToFinish:
                                // start to finish links gets treaded differently because the negative lags are countered since the milestone is created after.
                                string newLagString = GetSFNegativeLagString(receiver.TaskObj, handoffProject, receiverDep.LagString);
                                milestoneName = $"Give {TempHandoffCode} - {receiverDep.LagString}";
                                // An SF link becomes SS, because the milestone is linked from the
                                // start of the task.
                                giverDepLinkType = PjTaskLinkType.pjStartToStart;
                                giverDepLag = newLagString;
                                break;

                            default:
                                break;
                            #endregion
                        }

                        if (needToCreateGiverDepMilestone)
                        { CreateRecurringHandoffMilestone(handoffProject, giverDepTaskID, milestoneName, giverDepLinkType, giverDepLag, handoffLinkType, taskThatNeedsLinkToMilestone); }

                        LogConvertedExternalLinkAndAddtoResult(receiver, extPredInfo, needToCreateGiverDepMilestone);

                        // delete the task that linked to the external task since the external info has what was needed and there's no need anymore.
                        DeleteExternalTasksFromTaskGroup(receiver.TaskObj.SuccessorTasks, receiver.TaskObj.ProjectObject());

                        // The ID is recorded so that the outer loop skips this task when it
                        // reaches it as a giver.
                        if (!convertedExternalTaskIDs.Contains(receiver.TaskIntegratedUniqueID))
                        { convertedExternalTaskIDs.Add(receiver.TaskIntegratedUniqueID); }

                    }
                }
            }

            // This is the closing tick that was reserved by the +1 in Max.
            _pk.IncrementProgressValue(1, "");

            return _conversionResult;
        }

        private void CreateRecurringHandoffMilestone(Project milestoneProject, int addBeforeID, string milestoneName, PjTaskLinkType linkType, string lagString, HandoffType handoffType, Task taskToLinkMilestoneTo)
        {
            // The task returned is the one from CreateHandoffMilestone. When FlagHandoff inserts a
            // further milestone, the flag and code go on that inserted task, but the link goes on
            // this one.
            Task giverMilestone = CreateAndCodeHandoffMilestone(milestoneProject, addBeforeID, milestoneName, handoffType);
            LinkHandoffMilestone(giverMilestone, taskToLinkMilestoneTo, linkType, lagString, handoffType);
        }

        private Task CreateAndCodeHandoffMilestone(Project milestoneProject, int addBeforeID, string milestoneName, HandoffType handoffType)
        {
            Task giverMilestone = CreateHandoffMilestone(milestoneProject, addBeforeID, milestoneName);
            Task flaggedGiverMilestone;
            FlagHandoff(giverMilestone, handoffType, out flaggedGiverMilestone);
            SetHandoffCode(flaggedGiverMilestone, TempHandoffCode);
            LogCreatedHandoffMilestone(flaggedGiverMilestone, handoffType);
            return giverMilestone;
        }

        /// <summary>
        /// Creates the FS handoffs.  This must be called first before any other handoff creation since it helps to prep the giver task for the 
        /// other handoffs (basically just the increment flag to create a separate handoff code)
        /// </summary>
        /// <param name="taskWithExternalLinks">The giver.</param>
        private void CreateFSHandoffs(ExternallyLinkedTaskInfo taskWithExternalLinks)
        {
            // We only need to do these tasks first as they are the only ones that create a giver milestone
            var successorExternallyLinkedTaskInfos = taskWithExternalLinks.ExternalSuccessors.Values.Where(x => x.LinkType == PjTaskLinkType.pjFinishToStart).ToList();
            if (successorExternallyLinkedTaskInfos.Count == 0)
            { return; }

            var fsLagless = successorExternallyLinkedTaskInfos.Where(x => string.IsNullOrWhiteSpace(x.LagString)).ToList();
            bool givernNeedsHandoffFlagAdded = false;

            Task giverTaskObj = taskWithExternalLinks.TaskObj;

            if (fsLagless.Count > 0)
            {
                // FlagHandoff may return a new milestone in place of the task: this happens when
                // the task is already flagged as a receiver and has a duration. In that case the
                // receivers are coded against that milestone.
                FlagHandoff(taskWithExternalLinks.TaskObj, HandoffType.Giver, out giverTaskObj);
                SetHandoffCode(giverTaskObj, TempHandoffCode);
                if (giverTaskObj != taskWithExternalLinks.TaskObj)
                {
                    LogCreatedHandoffMilestone(giverTaskObj, HandoffType.Giver);
                    givernNeedsHandoffFlagAdded = true;
                }

                // set this true to force a new handoff group
                _incrementHandoffCode = true;
            }

            CodeAndLogReceivers(taskWithExternalLinks, giverTaskObj, fsLagless, givernNeedsHandoffFlagAdded);


            var fsWithLag = successorExternallyLinkedTaskInfos.Where(x => !string.IsNullOrWhiteSpace(x.LagString));
            // Links with the same lag string share one giver milestone and one code. Different
            // lags each get a separate milestone.
            var groupedByLags = fsWithLag.GroupBy(x => x.LagString);


            foreach (var lagGroup in groupedByLags)
            {
                FSorSSCreateAndCodeGiverHandoffMilestone(taskWithExternalLinks, PjTaskLinkType.pjFinishToStart, lagGroup);
            }
        }

        private void CodeAndLogReceivers(ExternallyLinkedTaskInfo giver, Task giverTaskObj, IEnumerable<ExternalDependencyInfo> successorDeps,
            bool createdHandoffMilestone)
        {
            // A successor that has no external successors of its own is flagged as a receiver in
            // place.
            foreach (var successor in successorDeps.Where(x => x.To.ExternalSuccessors.Count == 0).ToList())
            {
                CodeFlagAndLogReceiverHandoff(giver, successor, createdHandoffMilestone);
            }

            // If the successor has external successors, then that external successor needs a Handoff it goes either way.
            foreach (var successor in successorDeps.Where(x => x.To.ExternalSuccessors.Count > 0).ToList())
            {
                string successorProject = successor.To.ProjectName;
                Project prj = successor.To.TaskObj.GetApplication().Projects[successorProject];
                string milestoneName = $"Receive {TempHandoffCode} - {successorProject}";

                int addBefore = successor.To.TaskObj.ID;
                // When the task is the last in the project, addBefore is lowered by one so that
                // CreateHandoffMilestone inserts at tID + 1 and does not take its append-at-end
                // branch. This relies on ID matching the position in Tasks.
                if (addBefore == prj.Tasks.Count) addBefore--;

                Task receiverMilestone = CreateAndCodeHandoffMilestone(prj, addBefore, milestoneName, HandoffType.Receiver);
                LinkHandoffMilestone(receiverMilestone, successor.To.TaskObj, PjTaskLinkType.pjFinishToStart, successor.LagString, HandoffType.Receiver);
                LogConvertedExternalLinkAndAddtoResult(giver, successor, true);
            }

            return;
        }

        /// <summary>
        /// Creates the ss handoffs.
        /// </summary>
        /// <param name="taskWithExternalLinks">The task.</param>
        private void CreateSSHandoffs(ExternallyLinkedTaskInfo taskWithExternalLinks)
        {
            var ssLinks = taskWithExternalLinks.ExternalSuccessors.Values.Where(x => x.LinkType == PjTaskLinkType.pjStartToStart).ToList();
            if (!ssLinks.Any())
            { return; }

            // grouping by lag
            var groupedByLags = ssLinks.GroupBy(x => x.LagString);

            foreach (var lagGroup in groupedByLags)
            {
                FSorSSCreateAndCodeGiverHandoffMilestone(taskWithExternalLinks, PjTaskLinkType.pjStartToStart, lagGroup);
            }
        }

        /// <summary>
        /// Creates the FF handoffs.
        /// </summary>
        /// <param name="giver">The task.</param>
        private void CreateFFHandoffs(ExternallyLinkedTaskInfo giver)
        {
            // get teh ff links first
            var ffLinks = giver.ExternalSuccessors.Values.Where(x => x.LinkType == PjTaskLinkType.pjFinishToFinish).ToList();
            if (!ffLinks.Any())
            { return; }

            // First need to check if this needs a give (It always does no matter if it's FF or not)
            Task flaggedGiverTaskObj;
            // Every FF set needs a flagged giver, whatever the FS step did before it.
            FlagHandoff(giver.TaskObj, HandoffType.Giver, out flaggedGiverTaskObj);
            if (_incrementHandoffCode)
            {
                TempHandoffCode = BuildHandoffCode(giver.ProjectName);

                _incrementHandoffCode = true;
            }
            SetHandoffCode(flaggedGiverTaskObj, TempHandoffCode);
            if (flaggedGiverTaskObj != giver.TaskObj)
            {
                LogCreatedHandoffMilestone(flaggedGiverTaskObj, HandoffType.Giver);
            }

            // Group by the project name for ease of creating the receiver sets
            var groupedByProject = ffLinks.GroupBy(x => x.To.ProjectName);

            foreach (var receiverGroup in groupedByProject)
            {
                string receiverProjectName = receiverGroup.Key;
                Project prj = giver.TaskObj.GetApplication().Projects[receiverProjectName];
                string milestoneName = $"Receive {TempHandoffCode} - {receiverProjectName}";
                
                // With an ID of 0 the receiver milestone is appended at the end of the receiving
                // project.
                Task receiverMilestone = CreateAndCodeHandoffMilestone(prj, 0, milestoneName, HandoffType.Receiver);
                
                foreach (var ffDep in receiverGroup)
                {
                    LinkHandoffMilestone(receiverMilestone, ffDep.To.TaskObj, PjTaskLinkType.pjFinishToFinish, ffDep.LagString, HandoffType.Receiver);
                    LogConvertedExternalLinkAndAddtoResult(giver, ffDep, true);
                }
            }
        }

        /// <summary>
        /// Creates the SF handoffs.
        /// </summary>
        /// <param name="taskWithExternalLinks">The task with external links.</param>
        private void CreateSFHandoffs(ExternallyLinkedTaskInfo taskWithExternalLinks)
        {
            var sfLinks = taskWithExternalLinks.ExternalSuccessors.Values.Where(x => x.LinkType == PjTaskLinkType.pjStartToFinish).ToList();
            if (!sfLinks.Any())
            { return; }

            // group by the lag
            var groupedByLags = sfLinks.GroupBy(x => x.LagString);
            Project taskWithExternalLinksProject = taskWithExternalLinks.TaskObj.ProjectObject();
            int taskWithExternalLinksID = taskWithExternalLinks.TaskObj.ID;
            foreach (var lagsGroup in groupedByLags)
            {
                // first need to create a separate handoff code
                if (_incrementHandoffCode)
                {
                    TempHandoffCode = BuildHandoffCode(taskWithExternalLinks.ProjectName);
                }

                string milestoneName = $"Give {TempHandoffCode} - {lagsGroup.Key}";

                // The milestone needs to be placed right on top of the task, so that it starts when the predecessor task starts
                Task giverMilestone = CreateAndCodeHandoffMilestone(taskWithExternalLinksProject, taskWithExternalLinksID, milestoneName, HandoffType.Giver);

                // The start to start link has to have a negative lag.  This is because the milestone is created after the task, so the lag has to counter it
                string newLagString = GetSFNegativeLagString(taskWithExternalLinks.TaskObj, taskWithExternalLinksProject, lagsGroup.Key);

                // Link the milestone to the task in question
                LinkHandoffMilestone(giverMilestone, taskWithExternalLinks.TaskObj, PjTaskLinkType.pjStartToStart, newLagString, HandoffType.Giver);
                CodeAndLogReceivers(taskWithExternalLinks, giverMilestone, lagsGroup, true);

                // setting this true forces a new group

                _incrementHandoffCode = true;
            }
        }

        private void CodeFlagAndLogReceiverHandoff(ExternallyLinkedTaskInfo from, ExternalDependencyInfo toDep, bool createdHandoffMilestone)
        {
            Task flaggedHandoff;
            FlagHandoff(toDep.To.TaskObj, HandoffType.Receiver, out flaggedHandoff);
            SetHandoffCode(flaggedHandoff, TempHandoffCode);
            if (flaggedHandoff != toDep.To.TaskObj)
            {
                LogCreatedHandoffMilestone(flaggedHandoff, HandoffType.Receiver);
                // Only the local copy changes, and it changes only the value passed to the log
                // entry below.
                createdHandoffMilestone = true;
            }
            LogConvertedExternalLinkAndAddtoResult(from, toDep, createdHandoffMilestone);
        }

        /// <summary>
        /// Gets the sfs the lag.
        /// </summary>
        /// <param name="t">The t.</param>
        /// <param name="prj">The project.</param>
        /// <param name="sfLag">The sf lag.</param>
        /// <returns></returns>
        private static string GetSFNegativeLagString(Task t, Project prj, string sfLag)
        {
            int newLag = 0;
            if (!string.IsNullOrWhiteSpace(sfLag))
            {
                // A blank lag counts as 0 minutes.
                newLag = MSPDurationUtilities.ConvertDurationStringToDurationMinutes(sfLag, prj);
            }
            // Need to subtract the original milestone's duration
            return MSPDurationUtilities.ConvertDurationMinutesToDurationString(newLag - t.ScheduledDuration, PjFormatUnit.pjDays, prj);
        }
        /// <summary>
        /// FSs the or ss create and code giver handoff milestone.
        /// </summary>
        /// <param name="taskWithExternalLinks">The task with external links.</param>
        /// <param name="linkType">Type of the link.</param>
        /// <param name="lagGroup">The lag group.</param>
        private void FSorSSCreateAndCodeGiverHandoffMilestone(ExternallyLinkedTaskInfo taskWithExternalLinks, PjTaskLinkType linkType, IGrouping<string, ExternalDependencyInfo> lagGroup)
        {
            // first need to create a separate handoff code
            if (_incrementHandoffCode)
            {
                TempHandoffCode = BuildHandoffCode(taskWithExternalLinks.ProjectName);
            }

            // The milestone needs to be placed right below the FS predecessor task, so that it starts when the predecessor task finishes
            string milestoneName = $"Give {TempHandoffCode} - {taskWithExternalLinks.TaskIntegratedUniqueID}";
            Task giverMilestone = CreateAndCodeHandoffMilestone(taskWithExternalLinks.TaskObj.ProjectObject(), taskWithExternalLinks.TaskObj.ID, milestoneName, HandoffType.Giver);

            // Link the milestone to the task in question
            LinkHandoffMilestone(giverMilestone, taskWithExternalLinks.TaskObj, linkType, lagGroup.Key, HandoffType.Giver);
            CodeAndLogReceivers(taskWithExternalLinks, giverMilestone, lagGroup, true);

            // setting this true forces a new group
            _incrementHandoffCode = true;
        }

        /// <summary>
        /// Creates the Give Handoff Milestone.
        /// </summary>
        /// <param name="prj">The prj.</param>
        /// <param name="tID">The t identifier.</param>
        /// <param name="milestoneName">Name of the milestone.</param>
        /// <returns></returns>
        private Task CreateHandoffMilestone(Project prj, int tID, string milestoneName)
        {
            Task giverHandoff;
            // An ID of 0, or the ID of the last task, appends the milestone at the end. Any other
            // ID inserts it directly after that task, which assumes the ID matches the position.
            if (tID == prj.Tasks.Count || tID == 0)
            {
                giverHandoff = prj.Tasks.Add(milestoneName, System.Type.Missing);
            }
            else
            {
                giverHandoff = prj.Tasks.Add(milestoneName, tID + 1);
            }

            // A duration of 0 makes the task a milestone. Estimated is cleared so that the
            // duration does not show a "?".
            giverHandoff.Duration = 0;
            giverHandoff.Estimated = false;

            return giverHandoff;
        }

        /// <summary>
        /// Flags the give handoff milestone.
        /// </summary>
        /// <param name="handoff">The handoff.</param>
        /// <param name="type">The type.</param>
        /// <param name="flaggedHandoff">The flagged handoff.</param>
        private void FlagHandoff(Task handoff, HandoffType type, out Task flaggedHandoff)
        {
            PjField field = type == HandoffType.Giver ? _handoffSettings.GiverFlagField : _handoffSettings.ReceiverFlagField;
            // A task already flagged for the opposite role cannot hold both flags. If it has a
            // duration, a separate zero-length milestone is created to hold the new role.
            bool anotherHasBeenFlagged = type == HandoffType.Giver ? MSPFieldHelper.ParseFlagFieldValue(handoff.GetField(_handoffSettings.ReceiverFlagField)) :
                MSPFieldHelper.ParseFlagFieldValue(handoff.GetField(_handoffSettings.GiverFlagField));

            flaggedHandoff = handoff;

            // If the duration of the original task is positive, then create the milestone.
            if (anotherHasBeenFlagged && handoff.Duration > 0)
            {
                flaggedHandoff = CreateHandoffMilestone(handoff.ProjectObject(), handoff.ID, $"{((type == HandoffType.Giver) ? "Give" : "Receive")} {TempHandoffCode} - {_mph.GetTaskUID(handoff)}");
                // The milestone is linked FS with no lag. Its direction follows the handoff type,
                // as in LinkHandoffMilestone.
                LinkHandoffMilestone(flaggedHandoff, handoff, PjTaskLinkType.pjFinishToStart, string.Empty, type);
            }

            flaggedHandoff.SetField(field, MSPFieldHelper.ConvertBoolToFlagFieldValue(true));
            return;
        }

        private void LogCreatedHandoffMilestone(Task handoffMilestone, HandoffType type)
        {
            CreatedHandoffMilestoneLog log = new CreatedHandoffMilestoneLog()
            {
                HandoffCode = TempHandoffCode,
                IsGiver = type == HandoffType.Giver,
                IsReceiver = type == HandoffType.Receiver,
                MilestoneName = handoffMilestone.Name
            };
            _conversionResult.CreatedHandoffMilestones.Add(log);
        }

        /// <summary>
        /// Links the handoff milestone.
        /// </summary>
        /// <param name="handoffMilestone">The handoff milestone.</param>
        /// <param name="taskToLinkTo">The task to link to.</param>
        /// <param name="linkType">Type of the link.</param>
        /// <param name="lag">The lag.</param>
        private void LinkHandoffMilestone(Task handoffMilestone, Task taskToLinkTo, PjTaskLinkType linkType, string lag, HandoffType type)
        {
            // A giver milestone comes first and feeds the task, and a receiver milestone follows
            // the task. The predecessor/successor names are swapped relative to what the call
            // below is given.
            Task predecessor = type == HandoffType.Giver ? handoffMilestone : taskToLinkTo;
            Task successor = type == HandoffType.Giver ? taskToLinkTo : handoffMilestone;

            try
            {
                predecessor.LinkPredecessors(successor, linkType, lag);
            }
            catch (System.Runtime.InteropServices.COMException)
            {
                // If linking from one side fails with a COM error, the same link is tried from the
                // other side. A second failure is not caught.
                successor.LinkSuccessors(predecessor, linkType, lag);
            }
        }

        /// <summary>
        /// Builds the handoff code.
        /// </summary>
        /// <param name="projectName">Name of the project.</param>
        /// <returns></returns>
        private string BuildHandoffCode(string projectName)
        {
            LinkedSubprojectConversionInfo conversionInfo;
            if (!_subprojectInfo.TryGetValue(projectName, out conversionInfo))
            {
                // Every subproject that owns a giver must be in subprojectInfo, or the whole
                // conversion stops here.
                throw new InvalidOperationException("Missing subproject conversion info for '" + projectName + "'.");
            }

            // The counter lives on the shared info object, so numbering carries on across givers
            // and across calls.
            int newCurrentHandoffNumber = ++conversionInfo.CurrentHandoffNumber;
            return $"{conversionInfo.SubprojectAbbreviation}{_handoffPrefixDelimiter}{newCurrentHandoffNumber.ToString($"D{_handoffNumberOfDigits}")}";
        }

        /// <summary>
        /// Deletes the external tasks of the task group.
        /// </summary>
        /// <param name="tsks">The TSKS.</param>
        /// <param name="prj">The prj.</param>
        private void DeleteExternalTasksFromTaskGroup(Tasks tsks, Project prj)
        {
            List<int> externalTaskIDs = new List<int>();

            // UniqueIDs are collected first, and tasks are deleted only afterwards, so the
            // collection is not changed while it is being walked.
            foreach (Task externalSuccTask in tsks.ToArray())
            {
                if (externalSuccTask.ExternalTask)
                {
                    externalTaskIDs.Add(externalSuccTask.UniqueID);
                }
            }

            foreach (int externTaskID in externalTaskIDs)
            {
                prj.Tasks.UniqueID[externTaskID].Delete();
            }
        }
        /// <summary>
        /// Set's the task's handoff code
        /// </summary>
        /// <param name="t">The t.</param>
        /// <param name="handoffCode">The handoff code.</param>
        private void SetHandoffCode(Task t, string handoffCode)
        {
            string currHandoffCode = t.GetField(_handoffSettings.HandoffCodeField);
            if (string.IsNullOrWhiteSpace(currHandoffCode))
            {
                currHandoffCode = handoffCode;
            }
            else if (!currHandoffCode.Split(',').Contains(handoffCode))
            {
                currHandoffCode = currHandoffCode + "," + handoffCode;
            }

            // 255 characters is the limit checked for the text field that holds the combined
            // codes.
            if (currHandoffCode.Length > 255)
            {
                throw new Exception("The limit for the handoff code field was reached");
            }

            t.SetField(_handoffSettings.HandoffCodeField, currHandoffCode);
        }

        /// <summary>
        /// Gets the tasks with external links.
        /// </summary>
        /// <param name="masterProject">The master project.</param>
        /// <returns></returns>
        private List<ExternallyLinkedTaskInfo> GetTasksWithExternalLinks(Project masterProject)
        {
            Dictionary<int, ExternallyLinkedTaskInfo> externallyLinkedTasks = new Dictionary<int, ExternallyLinkedTaskInfo>();

            var subProjectSeedValues = new Dictionary<string, int>();
            _mph.MSPSubProjects.ForEach(sp =>
                {
                    // Add throws if two subprojects share the same name.
                    subProjectSeedValues.Add(sp.SubprojectName, sp.SeedValue);
                }
            );

            AddProjectExternallyLinkedTasksToDictionary(masterProject, externallyLinkedTasks, subProjectSeedValues);
            return externallyLinkedTasks.Values.ToList();
        }

        /// <summary>
        /// Adds the project externally linked tasks to dictionary.
        /// </summary>
        /// <param name="prj">The project.</param>
        /// <param name="externallyLinkedTasks">The externally linked tasks.</param>
        /// <param name="subProjectSeedValues">The sub project seed values.</param>
        private void AddProjectExternallyLinkedTasksToDictionary(Project prj, Dictionary<int, ExternallyLinkedTaskInfo> externallyLinkedTasks, Dictionary<string, int> subProjectSeedValues)
        {
            Task[] allTasks = MSPTaskUtilities.GetTaskArray(prj, OperationOption.AllTasks);
            _pk.Value = 0;
            // Max grows by one per scanned task, plus one closing tick, and is then replaced in
            // ConvertExternalDependencies.
            _pk.Max += allTasks.Length;
            _pk.Message = "Analyzing external links...";

            foreach (Task t in allTasks)
            {
                _pk.IncrementProgressValue(1, "");

                if (t == null)
                { continue; }

                if (t.ExternalTask)
                { continue; }
                string successorUIDs = t.UniqueIDSuccessors;
                if (!MSPIntegratedProjectHelper.StringContainsExternalMarker(successorUIDs))
                { continue; }

                int taskIntegratedUniqueID = _mph.GetTaskUID(t);

                // Update or create the task info object
                ExternallyLinkedTaskInfo taskInfo;
                if (!externallyLinkedTasks.TryGetValue(taskIntegratedUniqueID, out taskInfo))
                {
                    taskInfo = new ExternallyLinkedTaskInfo();
                    taskInfo.TaskObj = t;
                    taskInfo.TaskIntegratedUniqueID = taskIntegratedUniqueID;
                    taskInfo.ProjectName = t.ProjectWithoutExtension();
                    externallyLinkedTasks.Add(taskInfo.TaskIntegratedUniqueID, taskInfo);
                }

                // Parse the successors, converting IDs to integrated IDs
                string[] outboundDependencies = successorUIDs.Split(',');
                foreach (string outDep in outboundDependencies)
                {
                    if (!MSPIntegratedProjectHelper.StringContainsExternalMarker(outDep))
                    { continue; }

                    // The successor entry has the form path\project\UID-with-type-and-lag. The
                    // last backslash separates the project from the dependency part.
                    int lastDraftexternalMarkerIndex = outDep.LastIndexOf('\\');

                    string externalPrjName = outDep.Substring(0, lastDraftexternalMarkerIndex);
                    // temporarily remove path if it's there.
                    externalPrjName = FileHelper.GetFileNameWithoutFilePath(externalPrjName);
                    externalPrjName = FileHelper.GetFileNameWithoutExtension(externalPrjName, ".mpp");

                    // units of successorUID after the delimiter
                    string sUID = outDep.Substring(lastDraftexternalMarkerIndex + 1);
                    int originalIntegratedUid = MSPDependencyUtilities.GetDependencyIDInt(sUID);
                    int externalUID = originalIntegratedUid;
                    int seedVal;
                    if (subProjectSeedValues.TryGetValue(externalPrjName, out seedVal))
                    {
                        // The local UID is shifted by the subproject's seed into the integrated
                        // numbering that masterProject uses. A project with no seed keeps the raw
                        // UID.
                        externalUID = originalIntegratedUid + seedVal;
                    }
                    // Make sure it isn't already counted
                    if (taskInfo.ExternalSuccessors.ContainsKey(externalUID))
                    { continue; }

                    PjTaskLinkType type = MSPDependencyUtilities.GetDependencyType(sUID);
                    string lag = MSPDependencyUtilities.GetDependencyLagString(sUID);

                    Task externalTask = null;
                    try
                    {
                        // A target that cannot be found in the combined project is skipped without
                        // being recorded.
                        externalTask = prj.Tasks.UniqueID[externalUID];
                    }
                    catch (Exception)
                    {
                        continue;
                    }

                    ExternallyLinkedTaskInfo externalTaskInfo;
                    if (!externallyLinkedTasks.TryGetValue(externalUID, out externalTaskInfo))
                    {
                        externalTaskInfo = new ExternallyLinkedTaskInfo();
                        externalTaskInfo.TaskObj = externalTask;
                        externalTaskInfo.TaskIntegratedUniqueID = externalUID;
                        externalTaskInfo.ProjectName = externalPrjName;
                        externallyLinkedTasks.Add(externalTaskInfo.TaskIntegratedUniqueID, externalTaskInfo);
                    }

                    // Add the external successors to this object
                    ExternalDependencyInfo externalLink = new ExternalDependencyInfo()
                    {
                        To = externalTaskInfo,
                        From = taskInfo,
                        LinkType = type,
                        LagString = lag
                    };

                    // A target that has a predecessor from this task keeps only the first link
                    // from it.
                    if (!externalTaskInfo.ExternalPredecessors.ContainsKey(taskInfo.TaskIntegratedUniqueID))
                    {
                        externalTaskInfo.ExternalPredecessors.Add(taskInfo.TaskIntegratedUniqueID, externalLink);
                    }

                    taskInfo.ExternalSuccessors.Add(externalTaskInfo.TaskIntegratedUniqueID, externalLink);



                }
            }
            _pk.IncrementProgressValue(1, "");
        }

    }
}
