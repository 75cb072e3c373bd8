/*
 * Copies dates and task data between an open MS Project file and a list of other project files
 * named by path, in three modes: handoff dates matched by handoff code and giver/receiver role,
 * summarized (hammock) dates matched by a summarization code field, and one-to-one task data
 * matched by a PUID field. Each public method opens every remote file through the main project's
 * application. It then reads from or writes to that file and closes it only if it was not open
 * beforehand, saving after a post and discarding changes after a get. Which fields and directions
 * are used comes from the three settings objects, which InitializeProperties loads from a project
 * and SaveProperties writes back. Every phase resets the shared progress keeper before it loops.
 * Each method returns a log object that records what was written and whether it succeeded.
 */
using Exception = System.Exception;
using MSPA = Microsoft.Office.Interop.MSProject.Application;
using PUU = MSProjectUtilities.MSPProjectUtilities;
using MSPC = Microsoft.Office.Interop.MSProject.PjConstraint;

using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Office.Interop.MSProject;
using CyraVik.Common;
using CyraVik.Common.ProgressIndication;
using TalteRo.MultiProject;
using CyraVik.Common.Logging;
using MSProjectUtilities;
using Prism.Mvvm;
using CyraVik.Common.FileServices;
using CyraVik.Common.TextServices;

namespace TalteRo.MultiProject
{
    /// <summary>
    /// Methods for running synchronization tasks. Should be independent from all form controls
    /// </summary>
    public class SubprojectSynchronizer : BindableBase, ISubprojectSynchronizer
    {
        /// <summary>
        /// Supplies the handoff lists (all, givers or receivers) for any project, plus the base
        /// options that are loaded and saved together with the three settings objects below.
        /// </summary>
        private readonly IMultiProjectHandoffGeneral _handoffGeneral;
        /// <summary>
        /// Shared by every phase. Each loop sets its own Value, Max and Message, so progress
        /// restarts from zero at every stage rather than covering a whole run.
        /// </summary>
        private readonly IProgressKeeper _progressKeeper;
        private readonly ISSILogger _logger;

        /// <summary>
        /// Backing field for HandoffOptions. The posting and getting flags in it decide which
        /// handoff roles are read, logged and written.
        /// </summary>
        private SynchronizerHandoffSettings _handoffOptions;

        public SynchronizerHandoffSettings HandoffOptions
        {
            get => _handoffOptions;
            set => SetProperty(ref _handoffOptions, value);
        }

        /// <summary>
        /// Backing field for SummarizationOptions: the code field, the source of the custom dates,
        /// and which date groups are summarized and where they go.
        /// </summary>
        private SynchronizerSummarizationSettings _summarizationOptions;

        public SynchronizerSummarizationSettings SummarizationOptions
        {
            get => _summarizationOptions;
            set => SetProperty(ref _summarizationOptions, value);
        }

        /// <summary>
        /// Backing field for OneToOneOptions: the PUID field and the flags that pick which task
        /// values are copied.
        /// </summary>
        private SynchronizerOneToOneSettings _oneToOneOptions;
        public SynchronizerOneToOneSettings OneToOneOptions
        {
            get => _oneToOneOptions;
            set => SetProperty(ref _oneToOneOptions, value);
        }

        /// <summary>
        /// HandoffOptions is built from handoffGeneral.BaseOptions, so the handoff settings and the
        /// general handoff helper share one base options object. Assigning the properties through
        /// SetProperty raises change notifications for any bound view.
        /// </summary>
        public SubprojectSynchronizer(IMultiProjectHandoffGeneral handoffGeneral, IProgressKeeper progressKeeper, IAldeTix brasatecApp)
        {
            _logger = brasatecApp.Logger;
            HandoffOptions = new SynchronizerHandoffSettings(handoffGeneral.BaseOptions, brasatecApp);
            SummarizationOptions = new SynchronizerSummarizationSettings();
            OneToOneOptions = new SynchronizerOneToOneSettings();

            _handoffGeneral = handoffGeneral;
            _progressKeeper = progressKeeper;
        }


        #region Initialize and save

        /// <summary>
        /// Loads the base options first, then each settings object, from the given project. Call
        /// this before a sync so the options reflect that project's stored values.
        /// </summary>
        public void InitializeProperties(Microsoft.Office.Interop.MSProject.Project prj)
        {
            _handoffGeneral.BaseOptions.InitializeProperties(prj);
            HandoffOptions.InitializeProperties(prj);
            SummarizationOptions.InitializeProperties(prj);
            OneToOneOptions.InitializeProperties(prj);
        }

        /// <summary>
        /// Mirror of InitializeProperties: writes the base options and all three settings objects
        /// into the project, in the same order.
        /// </summary>
        public void SaveProperties(Microsoft.Office.Interop.MSProject.Project prj)
        {
            _handoffGeneral.BaseOptions.SaveProperties(prj);
            HandoffOptions.SaveProperties(prj);
            SummarizationOptions.SaveProperties(prj);
            OneToOneOptions.SaveProperties(prj);
        }

        #endregion

        #region Handoff syncing

        /// <summary>
        /// Post handoff dates from the current project to the receiving sub projects 
        /// </summary>
        /// <param name="prj"></param>
        /// <returns></returns>
        public HandoffSyncResult PostHandoffDatesToSubprojects(Microsoft.Office.Interop.MSProject.Project prj, IEnumerable<string> remoteProjectAddresses)
        {
            // HandoffInfo starts as one log entry per main handoff that is relevant to the enabled
            // options. GetUpdatedSyncHandoffLog later flags the entries whose code received at
            // least one successful post.
            var result = new HandoffSyncResult();
            var prjApp = prj.GetApplication();

            var prjHandoffs = new List<Handoff>();
            // Every handoff in the main project is loaded, because the giver and receiver options
            // below each filter this same list.
            prjHandoffs = _handoffGeneral.GetAllHandoffs(prj, false);


            #region Add dates to Sync Log

            #region Add Givers
            // Givers are logged when either option that posts giver dates is on. With receiver
            // posting also on, a handoff that is both giver and receiver is logged by both blocks.
            if (HandoffOptions.PostingOptions.PostDateGiverToReceiver || HandoffOptions.PostingOptions.PostDateGiverToGiver)
            {
                prjHandoffs.Where(cpd => cpd.Giver)
                    .ToList().ForEach(cpd => result.HandoffInfo.Add(SyncHandoffLog.FromCrossProjectDependency(cpd)));
            }
            #endregion

            #region Add Receivers
            if (HandoffOptions.PostingOptions.PostDateReceiverToReceiver)
            {
                prjHandoffs.Where(cpd => cpd.Receiver)
                    .ToList().ForEach(cpd => result.HandoffInfo.Add(SyncHandoffLog.FromCrossProjectDependency(cpd)));
            }
            #endregion

            #endregion

            // Each remote file is handled in full: open, post every matching code, then close,
            // before the next file is opened.
            foreach (string remote in remoteProjectAddresses)
            {
                #region Initial progression messages
                // Value is reset and bumped by one before Max is known; Max is set only once the
                // remote codes have been counted.
                _progressKeeper.Value = 0;
                _progressKeeper.Message = "Posting dates to " + remote.GetFileNameWithoutFilePath();
                _progressKeeper.IncrementProgressValue(1);
                #endregion

                // Checked before opening, so that a file the user already had open is left open
                // afterwards instead of being closed.
                bool remoteOpenAlready = MSPProjectUtilities.ProjectFileIsOpen(prjApp, remote);
                // Opened with the flag false, unlike the get paths, which pass true and close
                // without saving. A post saves the remote file when it closes it.
                Microsoft.Office.Interop.MSProject.Project remotePrj = prjApp.OpenProjectFile(remote, false);

                #region Post to remote
                if (remotePrj != null)
                {
                    var remoteHandoffs = new List<Handoff>();
                    var remoteHandoffCodes = new List<string>();

                    // Remote handoffs are fetched without role filtering. Each SyncHandoffs call
                    // narrows them to the target role.
                    remoteHandoffs = _handoffGeneral.GetAllHandoffs(remotePrj, false);
                    remoteHandoffCodes = remoteHandoffs.Select(cpd => cpd.HandoffCode).Distinct().ToList();

                    // Only codes present in the remote file are iterated. A code that exists only
                    // in the main project is never posted. A code that exists only remotely yields
                    // an empty mainCpds, so SyncHandoffs posts nothing for it.
                    remoteHandoffCodes = SortRemoteHandoffCodesForPost(prjHandoffs, remoteHandoffCodes);

                    // One progress step per remote code, matching the increment at the end of the
                    // loop body.
                    _progressKeeper.Max = remoteHandoffCodes.Count;

                    foreach (string handoffCode in remoteHandoffCodes)
                    {
                        // Both sides are filtered to the current code, so dates only ever travel
                        // between handoffs that share a HandoffCode.
                        var remoteCpds = remoteHandoffs.Where(remoteCpd => remoteCpd.HandoffCode == handoffCode).ToList();
                        var mainCpds = prjHandoffs.Where(mainCpd => mainCpd.HandoffCode == handoffCode).ToList();

                        // Latest finish of the main givers with this code goes onto the remote
                        // receivers' GiverToReceiverDateField. This is the only call here that can
                        // also mark receivers complete.
                        if (HandoffOptions.PostingOptions.PostDateGiverToReceiver)
                        {
                            result.ConnectionsMade.AddRange(
                                SyncHandoffs(
                                    mainCpds, HandoffType.Giver,
                                    remoteCpds, HandoffType.Receiver,
                                    StartOrFinish.Finish, HandoffOptions.PostingOptions.GiverToReceiverDateField)
                                );
                        }

                        // Latest finish of the main givers goes onto the remote givers with the
                        // same code.
                        if (HandoffOptions.PostingOptions.PostDateGiverToGiver)
                        {
                            result.ConnectionsMade.AddRange(
                                SyncHandoffs(
                                    mainCpds, HandoffType.Giver,
                                    remoteCpds, HandoffType.Giver,
                                    StartOrFinish.Finish, HandoffOptions.PostingOptions.GiverToGiverDateField)
                                );
                        }

                        // Receiver to receiver uses the latest Start of the main receivers rather
                        // than a finish date.
                        if (HandoffOptions.PostingOptions.PostDateReceiverToReceiver)
                        {
                            result.ConnectionsMade.AddRange(
                                SyncHandoffs(
                                    mainCpds, HandoffType.Receiver,
                                    remoteCpds, HandoffType.Receiver,
                                    StartOrFinish.Start, HandoffOptions.PostingOptions.ReceiverToReceiverDateField)
                                );
                        }

                        _progressKeeper.IncrementProgressValue(1);
                    }
                }
                
                #endregion

                #region Close remote project if it wasn't open already
                // Files that were open before the sync stay open with their changes unsaved; only
                // files opened here are saved and closed.
                if (!remoteOpenAlready)
                {
                    remotePrj.Close(Microsoft.Office.Interop.MSProject.PjSaveType.pjSave, _progressKeeper);
                }
                #endregion
            }

            // Replaces HandoffInfo with the same entries, now with ConnectionFound set for every
            // code that had a successful post.
            result.HandoffInfo = GetUpdatedSyncHandoffLog(result);

            return result;
        }

        /// <summary>
        /// Reorders the remote codes by the main project's handoff dates. Codes with no matching
        /// main handoff get DateTime.MinValue and so come first.
        /// </summary>
        private List<string> SortRemoteHandoffCodesForPost(List<Handoff> mainCpds, List<string> remoteHandoffCodes)
        {
            #region Prioritize Givers
            if (HandoffOptions.PostingOptions.PostDateGiverToReceiver || HandoffOptions.PostingOptions.PostDateGiverToGiver)
            {
                // For each code, keeps the latest finish among the main givers; several givers may
                // share one code.
                var finishDates = mainCpds
                    .Where(h => h.Giver)
                    .GroupBy(h => h.HandoffCode)
                    .ToDictionary(g => g.Key, g => g.Max(h => h.Finish));

                // Example: giver finishes A = Mar 5, B = Mar 1, and C has no giver, giving the
                // order C, B, A.
                remoteHandoffCodes = remoteHandoffCodes
                    .OrderBy(code => finishDates.TryGetValue(code, out DateTime date) ? date : DateTime.MinValue)
                    .ToList();
            }
            #endregion

            // Runs after the giver sort when both are enabled. OrderBy is stable, so the receiver
            // start order wins and the giver order only breaks ties between equal start dates.
            if (HandoffOptions.PostingOptions.PostDateReceiverToReceiver)
            {
                var startDates = mainCpds
                    .Where(h => h.Receiver)
                    .GroupBy(h => h.HandoffCode)
                    .ToDictionary(g => g.Key, g => g.Max(h => h.Start));

                // Codes without a main receiver get DateTime.MinValue and move to the front.
                remoteHandoffCodes = remoteHandoffCodes
                    .OrderBy(code => startDates.TryGetValue(code, out DateTime date) ? date : DateTime.MinValue)
                    .ToList();
            }

            return remoteHandoffCodes;
        }

        /// <summary>
        /// Get-side counterpart of SortRemoteHandoffCodesForPost. The order comes from the combined
        /// remote data, not from the main project's own dates.
        /// </summary>
        private List<string> SortRemoteHandoffCodesForGet(List<RemoteHandoffData> remoteCpds, List<string> mainHandoffCodes)
        {
            #region Prioritize Givers
            // Each remote entry already merges all files for one code and category, so Min over a
            // group normally sees a single MaxFinish value.
            if (HandoffOptions.GettingOptions.GetDatesGiversToReceivers || HandoffOptions.PostingOptions.PostDateGiverToGiver)
            {
                var finishDates = remoteCpds
                    .Where(h => h.HandoffCategory == HandoffType.Giver)
                    .GroupBy(h => h.HandoffCode)
                    .ToDictionary(g => g.Key, g => g.Min(h => h.MaxFinish));

                mainHandoffCodes = mainHandoffCodes
                    .OrderBy(h => finishDates.TryGetValue(h, out DateTime date) ? date : DateTime.MinValue)
                    .ToList();
            }
            #endregion

            #region Prioritize Receivers
            // As in the post sort, this second, stable ordering by remote receiver start takes
            // precedence over the giver order.
            if (HandoffOptions.GettingOptions.GetDatesReceiversToReceivers)
            {
                var startDates = remoteCpds
                    .Where(h => h.HandoffCategory == HandoffType.Receiver)
                    .GroupBy(h => h.HandoffCode)
                    .ToDictionary(g => g.Key, g => g.Min(h => h.MaxStart));

                mainHandoffCodes = mainHandoffCodes
                    .OrderBy(code => startDates.TryGetValue(code, out DateTime date) ? date : DateTime.MinValue)
                    .ToList();
            } 
            #endregion

            return mainHandoffCodes;
        }

        /// <summary>
        /// Get all handoff dates from sub projects into the this project
        /// </summary>
        /// <param name="prj"></param>
        /// <returns></returns>
        public HandoffSyncResult GetHandoffDatesFromSubprojects(Microsoft.Office.Interop.MSProject.Project prj, IEnumerable<string> remoteProjectAddresses)
        {
            // Dates flow from the remote files into the main project; the remote files are opened
            // read-side and closed without saving.
            var result = new HandoffSyncResult();
            var prjApp = prj.GetApplication();

            var prjHandoffs = new List<Handoff>();

            // Only receivers are loaded when the enabled options post onto receivers alone; only
            // givers when giver to giver is the sole option. Any other mix, including no option at
            // all, loads every handoff.
            if ((HandoffOptions.GettingOptions.GetDatesGiversToReceivers || HandoffOptions.GettingOptions.GetDatesReceiversToReceivers) &&
                !HandoffOptions.GettingOptions.GetDatesGiversToGivers)
            {
                prjHandoffs = _handoffGeneral.GetReceivers(prj, false);
            }
            else if (HandoffOptions.GettingOptions.GetDatesGiversToGivers && !HandoffOptions.GettingOptions.GetDatesGiversToReceivers && !HandoffOptions.GettingOptions.GetDatesReceiversToReceivers)
            {
                prjHandoffs = _handoffGeneral.GetGivers(prj, false);
            }
            else
            {
                prjHandoffs = _handoffGeneral.GetAllHandoffs(prj, false);
            }

            // Every loaded main handoff gets a log entry, even those whose code is never found
            // remotely; those keep ConnectionFound false.
            prjHandoffs.ForEach(cpd => result.HandoffInfo.Add(SyncHandoffLog.FromCrossProjectDependency(cpd)));

            // Returns at most one entry per code and handoff category, already merged across all
            // remote files.
            var remoteHandoffs = GetRemoteHandoffInfo(remoteProjectAddresses, prjApp);

            // With no remote data, nothing is posted and the log is returned unchanged apart from
            // the ConnectionFound pass.
            if (remoteHandoffs.Count> 0)
            {
                // Codes are taken per main handoff without Distinct, so a code shared by several
                // main handoffs appears once for each of them in this list and in the progress
                // Max.
                var handoffCodes = prjHandoffs.Select(cpd => cpd.HandoffCode).ToList();

                handoffCodes = SortRemoteHandoffCodesForGet(remoteHandoffs, handoffCodes);

                _progressKeeper.Value = 0;
                _progressKeeper.Max = handoffCodes.Count;
                _progressKeeper.Message = "Syncing remote project data with this project...";

                // Codes are processed in the order produced by SortRemoteHandoffCodesForGet.
                foreach (string handoffCode in handoffCodes)
                {
                    // All main handoffs carrying this code. Each one is matched against the remote
                    // giver and receiver entries for the code.
                    var linkedHandoffs = prjHandoffs.Where(cpd => cpd.HandoffCode == handoffCode).ToList();

                    // This walks every remote entry for the code, one per category.
                    // Each branch below checks HandoffCategory, so only options matching that
                    // entry's category post a date.
                    foreach (var remoteData in remoteHandoffs.Where(rh => rh.HandoffCode == handoffCode).ToList())
                    if (remoteData != null)
                    {
                        // A single main handoff can take part in more than one branch when it is
                        // both giver and receiver and the options allow it.
                        foreach (var handoff in linkedHandoffs)
                        {
                            // Remote givers' latest finish is posted onto a main receiver.
                            if (HandoffOptions.GettingOptions.GetDatesGiversToReceivers && handoff.Receiver && remoteData.HandoffCategory == HandoffType.Giver)
                            {
                                result.ConnectionsMade.Add(PostDateToHandoff(handoff, remoteData.MaxFinish, HandoffOptions.GettingOptions.GiverToReceiverDateField));

                                // AllComplete is true only if every remote giver task with this
                                // code, across all files, is at 100 percent.
                                if (HandoffOptions.MarkReceiverMilestonesComplete)
                                {
                                    TryMarkReceiverComplete(HandoffOptions.GettingOptions.GiverToReceiverDateField, handoff, remoteData.MaxFinish, remoteData.AllComplete);
                                }
                            }

                            // Remote givers' latest finish is posted onto a main giver with the
                            // same code.
                            if (HandoffOptions.GettingOptions.GetDatesGiversToGivers && handoff.Giver && remoteData.HandoffCategory == HandoffType.Giver)
                            {
                                result.ConnectionsMade.Add(PostDateToHandoff(handoff, remoteData.MaxFinish, HandoffOptions.GettingOptions.GiverToGiverDateField));
                            }

                            // Remote receivers' latest start, not finish, is posted onto a main
                            // receiver.
                            if (HandoffOptions.GettingOptions.GetDatesReceiversToReceivers && handoff.Receiver && remoteData.HandoffCategory == HandoffType.Receiver)
                            {
                                result.ConnectionsMade.Add(PostDateToHandoff(handoff, remoteData.MaxStart, HandoffOptions.GettingOptions.ReceiverToReceiverDateField));
                            }
                        }
                    }

                    // One step per entry in handoffCodes, matching the Max set before the loop.
                    _progressKeeper.IncrementProgressValue(1);
                }
            }

            // Flags log entries whose code had at least one successful post, exactly as the post
            // path does.
            result.HandoffInfo = GetUpdatedSyncHandoffLog(result);

            return result;
        }


        #region Helper methods
        /// <summary>
        /// Posts one date from the main handoffs of mainHandoffType onto every remote handoff of
        /// remoteHandoffType. Returns an empty list when either side has no handoff of the wanted
        /// type.
        /// </summary>
        private List<SyncConnectionLog> SyncHandoffs(List<Handoff> mainCpds, HandoffType mainHandoffType, List<Handoff> remoteCpds, HandoffType remoteHandoffType, StartOrFinish dateType, PjField dateField)
        {
            var returnConnections = new List<SyncConnectionLog>();

            // Keeps only the remote handoffs of the target role. Without any of them there is
            // nothing to write.
            var subset = remoteCpds.Where(remoteCpd => remoteCpd.IsHandoffType(remoteHandoffType)).ToList();

            if (subset.Count > 0)
            {
                // Keeps only the main handoffs that supply the date.
                var mainSubSet = mainCpds.Where(mainCpd => mainCpd.IsHandoffType(mainHandoffType)).ToList();

                if (mainSubSet.Count > 0)
                {
                    // Today stays the posted date only if dateType is neither Start nor Finish.
                    // Each of those two values replaces it.
                    var date = DateTime.Today;

                    if (dateType == StartOrFinish.Start)
                    {
                        // The latest value across all source handoffs is posted. Example: givers
                        // finishing Mar 3 and Mar 7 make every matching remote handoff receive Mar
                        // 7.
                        date = mainSubSet.Max(mainCpd => mainCpd.Task.Start);
                    }

                    if (dateType == StartOrFinish.Finish)
                    {
                        date = mainSubSet.Max(mainCpd => mainCpd.Task.Finish);
                    }

                    foreach (var subCpd in subset)
                    {
                        var sync = PostDateToHandoff(subCpd, date, dateField);

                        // Only giver dates landing on a receiver can complete it, and only when
                        // the option is enabled.
                        if (HandoffOptions.MarkReceiverMilestonesComplete && mainHandoffType == HandoffType.Giver && subCpd.Receiver)
                        {
                            // Completion requires every source giver with this code to be at 100
                            // percent; one unfinished giver blocks it.
                            bool allGiversComplete = mainSubSet.All(cpd => cpd.Task.PercentComplete == 100);
                            
                            TryMarkReceiverComplete(dateField, subCpd, date, allGiversComplete);
                        }

                        // The log is added whether or not the post succeeded. Success is recorded
                        // inside the log entry.
                        returnConnections.Add(sync);
                    }

                }
            }

            return returnConnections;
        }

        /// <summary>
        /// Marks a receiver milestone as done on the posted date. Each guard below returns early,
        /// and the task is changed only if every guard passes.
        /// </summary>
        private void TryMarkReceiverComplete(PjField postDateField, Handoff cpd, DateTime postedDate, bool allGiversComplete)
        {
            // Only a date posted into the task's own Start or Finish counts. A date written to any
            // other field leaves the receiver's progress untouched.
            bool blnDonePostingDates = (postDateField == PjField.pjTaskStart || postDateField == PjField.pjTaskFinish);

            if (!cpd.Receiver)
                return;

            if (!blnDonePostingDates)
                return;

            if (!allGiversComplete)
                return;

            // Only milestones are marked; a receiver with duration keeps its schedule.
            if (cpd.Task.Milestone == false)
                return;

            // A task that already has an actual start or finish is left as it is, so recorded
            // progress is never overwritten.
            if (cpd.Task.HasActualStart())
                return;

            if (cpd.Task.HasActualFinish())
                return;

            // The project status date is the cutoff; a handoff date in the future cannot be
            // recorded as actual.
            var statusDate = cpd.Task.ProjectObject().ProjectStatusDate();

            // Example: status date Mar 10. A posted date of Mar 7 marks the milestone, while Mar
            // 12 leaves it untouched.
            if (postedDate > statusDate)
                return;

            // Actual start and finish are both set to the posted date. The milestone then carries
            // the date as progress.
            cpd.Task.ActualStart = postedDate;
            cpd.Task.ActualFinish = postedDate;
            // Resets the SNET or FNET constraint that PostDateToHandoff applied just before this
            // call, since the date is now held by the actuals.
            cpd.Task.ConstraintType = PjConstraint.pjASAP;
        }

        /// <summary>
        /// Writes one date into one task field and returns a log of the attempt. Success means the
        /// written value could be read back, or, for other fields, that no exception was thrown.
        /// </summary>
        private SyncConnectionLog PostDateToHandoff(Handoff cpd, DateTime postDate, Microsoft.Office.Interop.MSProject.PjField postDateField)
        {
            bool postSuccess = false;

            try
            {
                // Start posts go through a Start No Earlier Than constraint, so the date holds as
                // a lower bound when the project reschedules.
                if (postDateField == Microsoft.Office.Interop.MSProject.PjField.pjTaskStart)
                {
                    // Tasks with an actual start are skipped: nothing is written and the log
                    // reports failure.
                    if (!cpd.Task.HasActualStart())
                    {
                        // The constraint type is set before the date so that the constraint date
                        // applies to a SNET constraint.
                        cpd.Task.ConstraintType = PjConstraint.pjSNET;

                        cpd.Task.ConstraintDate = postDate;
                        cpd.Task.Start = postDate;
                        // If the value read back differs from the DateTime that was assigned, the
                        // date is assigned again as a string in the current culture's general
                        // short date/time pattern.
                        if (cpd.Task.ConstraintDate != postDate)
                        {
                            cpd.Task.ConstraintDate = postDate.ToString("g");
                        }

                        // Success is judged by reading the constraint date back, so a date the
                        // application shifted or rejected counts as a failure.
                        if (cpd.Task.ConstraintDate == postDate)
                        {
                            postSuccess = true;
                        }
                    }
                }
                else if (postDateField == Microsoft.Office.Interop.MSProject.PjField.pjTaskFinish)
                {
                    // Finish posts mirror the start branch with a Finish No Earlier Than
                    // constraint and the task's Finish. They are skipped when the task has an
                    // actual finish.
                    if (!cpd.Task.HasActualFinish())
                    {
                        cpd.Task.ConstraintType = PjConstraint.pjFNET;

                        cpd.Task.ConstraintDate = postDate;
                        cpd.Task.Finish = postDate;
                        if (cpd.Task.ConstraintDate != postDate)
                        {
                            cpd.Task.ConstraintDate = postDate.ToString("g");
                        }

                        if (cpd.Task.ConstraintDate == postDate)
                        {
                            postSuccess = true;
                        }
                    }
                }
                else
                {
                    // Any other field (for example a custom date field) is written as a string. No
                    // read-back is done, so success means only that no exception was thrown.
                    cpd.Task.SetField2(postDateField, postDate.ToString("g"));
                    postSuccess = true;
                }
            }
            catch (Exception)
            {
                // Any exception during the write is recorded as a failed post and not rethrown, so
                // one bad task does not stop the remaining handoffs.
                postSuccess = false;
            }

            // Resolves the display name of the field for the log, using the application that owns
            // the task.
            var fieldName = cpd.Task.GetApplication().FieldConstantToFieldName(postDateField);

            var log = new SyncConnectionLog
            {
                HandoffCode = cpd.HandoffCode,
                CpdUID = cpd.Task.UniqueID,
                CpdName = cpd.Task.Name,
                CpdProject = cpd.Task.Project,

                DatePosted = postDate,
                DateFieldPostedTo = fieldName,
                Success = postSuccess
            };

            // The note is written into SyncLogField on the task itself, using the success value
            // just computed.
            if (HandoffOptions.LogSyncNotes)
            {
                // A failure to write the note is swallowed and does not change log.Success.
                try
                {
                    if (log.Success)
                    {
                        cpd.Task.SetField2(HandoffOptions.SyncLogField, $"Handoff synchronized @ {DateTime.Now}; Handoff Date = {postDate}");
                    }
                    else
                    {
                        cpd.Task.SetField2(HandoffOptions.SyncLogField, "Handoff could not be synchronized.");
                    }
                }
                catch (Exception)
                {
                }
            }

            return log;
        }

        /// <summary>
        /// Collects the date ranges of the handoffs found in the remote project files, grouped by handoff code and handoff type
        /// </summary>
        /// <param name="remoteProjectAddresses">Paths of the remote project files</param>
        /// <param name="prjApp"></param>
        /// <returns></returns>
        private List<RemoteHandoffData> GetRemoteHandoffInfo(IEnumerable<string> remoteProjectAddresses, Microsoft.Office.Interop.MSProject.Application prjApp)
        {
            // Builds one entry per handoff code and category, widened across every remote file
            // read.
            var remoteHandOffDates = new List<RemoteHandoffData>();

            // One progress step per file, incremented even when a file fails to open.
            _progressKeeper.Max = remoteProjectAddresses.Count();
            _progressKeeper.Value = 0;

            foreach (string remoteFile in remoteProjectAddresses)
            {
                _progressKeeper.Message = "Getting data from " + remoteFile.GetFileNameWithoutFilePath();

                bool remoteOpenAlready = MSPProjectUtilities.ProjectFileIsOpen(prjApp, remoteFile);
                // Opened with true, and closed below without saving, because this path only reads.
                Microsoft.Office.Interop.MSProject.Project remotePrj = prjApp.OpenProjectFile(remoteFile, true);

                if (remotePrj != null)//Project opened sucessfully
                {
                    var remoteHandoffs = new List<Handoff>();

                    // Loads only the roles whose dates the enabled get options need. Remote givers
                    // feed both giver options, and remote receivers feed receiver to receiver. Any
                    // other mix loads every handoff.
                    if ((HandoffOptions.GettingOptions.GetDatesGiversToReceivers || HandoffOptions.GettingOptions.GetDatesGiversToGivers) &&
                        !HandoffOptions.GettingOptions.GetDatesReceiversToReceivers)
                    {
                        remoteHandoffs = _handoffGeneral.GetGivers(remotePrj, false); //Getting Givers
                    }
                    else if (HandoffOptions.GettingOptions.GetDatesReceiversToReceivers && !HandoffOptions.GettingOptions.GetDatesGiversToReceivers && !HandoffOptions.GettingOptions.GetDatesGiversToGivers)
                    {
                        remoteHandoffs = _handoffGeneral.GetReceivers(remotePrj, false); //Getting Receivers
                    }
                    else
                    {
                        remoteHandoffs = _handoffGeneral.GetAllHandoffs(remotePrj, false);
                    }

                    #region Store Processed Remote Info
                    // Each distinct code in this file is processed once, for each handoff type.
                    foreach (string cpdCode in remoteHandoffs.Select(cpd => cpd.HandoffCode).Distinct().ToList())
                    {
                        // The loop covers the HandoffType values 0 and 1, one pass per role.
                        for (int i = 0; i < 2; i++)
                        {
                            HandoffType type = (HandoffType)i;

                            var remoteCachedCpds = remoteHandoffs.Where(g => g.HandoffCode == cpdCode && g.IsHandoffType(type)).ToList();

                            if (remoteCachedCpds.Count > 0)
                            {
                                // The earliest and latest start and finish among this file's
                                // handoffs with this code and role.
                                DateTime minStart = remoteCachedCpds.Min(g => g.Task.Start);
                                DateTime maxStart = remoteCachedCpds.Max(g => g.Task.Start);

                                DateTime minFinish = remoteCachedCpds.Min(g => g.Task.Finish);
                                DateTime maxFinish = remoteCachedCpds.Max(g => g.Task.Finish);

                                // True only if every such task in this file is at 100 percent.
                                var allComplete = remoteCachedCpds.All(g => g.Task.PercentComplete == 100);

                                // An entry already built from an earlier file is widened in place
                                // instead of being duplicated.
                                if (remoteHandOffDates.Where(rh => rh.HandoffCategory == type)
                                    .Select(rh => rh.HandoffCode).Contains(cpdCode))
                                {
                                    var remoteData = remoteHandOffDates.Where(rh => rh.HandoffCode == cpdCode && rh.HandoffCategory == type).FirstOrDefault();

                                    if (remoteData != null)
                                    {
                                        // Ranges only grow. Example: file 1 has giver finish Mar 3
                                        // and file 2 has Mar 8 for the same code, so MaxFinish
                                        // becomes Mar 8 while MinFinish stays Mar 3.
                                        if (remoteData.MinStart > minStart) { remoteData.MinStart = minStart; }
                                        if (remoteData.MaxStart < maxStart) { remoteData.MaxStart = maxStart; }
                                        if (remoteData.MinFinish > minFinish) { remoteData.MinFinish = minFinish; }
                                        if (remoteData.MaxFinish < maxFinish) { remoteData.MaxFinish = maxFinish; }
                                        // AllComplete can only go from true to false, so it holds
                                        // only if every file's tasks were complete.
                                        if (!allComplete) { remoteData.AllComplete = false; }
                                    }
                                }
                                else
                                {
                                    // First time this code and role are seen; the entry starts
                                    // with this file's values.
                                    var remoteData = new RemoteHandoffData
                                    {
                                        HandoffCode = cpdCode,
                                        HandoffCategory = type,
                                        MinStart = minStart,
                                        MaxStart = maxStart,
                                        MinFinish = minFinish,
                                        MaxFinish = maxFinish,
                                        AllComplete = allComplete
                                    };

                                    remoteHandOffDates.Add(remoteData);
                                }
                            }
                        }
                    }
                    #endregion
                }

                #region Close
                // Only files opened by this method are closed, and their changes are discarded.
                if (!remoteOpenAlready)
                {
                    remotePrj.Close(Microsoft.Office.Interop.MSProject.PjSaveType.pjDoNotSave);
                } 
                #endregion

                _progressKeeper.IncrementProgressValue(1);
            }

            return remoteHandOffDates;
        }

        /// <summary>
        /// Returns a new list holding the same log entries. ConnectionFound is set on every entry
        /// whose code had at least one successful connection, however many entries share that code.
        /// </summary>
        private List<SyncHandoffLog> GetUpdatedSyncHandoffLog(HandoffSyncResult result)
        {
            var resultUpdate = result.HandoffInfo.ToList();

            // Failed posts do not count, so a code whose every attempt failed stays unmarked.
            var codes = result.ConnectionsMade.Where(l => l.Success).Select(l => l.HandoffCode).ToList().Distinct().ToList();

            foreach (var log in resultUpdate)
            {
                if (codes.Contains(log.HandoffCode))
                {
                    log.ConnectionFound = true;
                }
            }

            return resultUpdate;
        }

        #endregion

        #endregion

        #region Hammocking

        /// <summary>
        /// Collects summary dates per code from every remote file, merges them, and then writes
        /// them into the tasks of the main project that carry the same codes.
        /// </summary>
        public HammockSyncResult GetSummarizedDatesFromSubprojects(Microsoft.Office.Interop.MSProject.Project prj, IEnumerable<string> remoteProjectAddresses)
        {
            var result = new HammockSyncResult();
            // Keyed by summarization code; holds the running merged dates across remote files.
            var summarizationDictionary = new Dictionary<string, SummarizationDates>();

            var prjApp = prj.GetApplication();

            foreach (string remoteAddress in remoteProjectAddresses)
            {
                bool remoteOpenAlready = MSPProjectUtilities.ProjectFileIsOpen(prjApp, remoteAddress);
                // Opened with true and closed without saving, since the remote files are only
                // read.
                Microsoft.Office.Interop.MSProject.Project remoteProject = prjApp.OpenProjectFile(remoteAddress, true);

                // A file that fails to open contributes an empty dictionary, so the merge loop is
                // skipped for it.
                foreach (var sd in remoteProject != null ? GetSummaryDatesDictionary(remoteProject) : new Dictionary<string, SummarizationDates>())
                {
                    if (summarizationDictionary.ContainsKey(sd.Key))
                    {
                        var curSd = summarizationDictionary[sd.Key];

                        // Starts merge to the earlier date and finishes to the later one. A null
                        // on either side yields null, as GetTempDateValue returns null unless both
                        // values are present.
                        curSd.MinCustomStart = GetTempDateValue(sd.Value.MinCustomStart, curSd.MinCustomStart, LessThanGreaterThan.LessThan);
                        curSd.MaxCustomFinish = GetTempDateValue(sd.Value.MaxCustomFinish, curSd.MaxCustomFinish, LessThanGreaterThan.GreaterThan);

                        curSd.MinActualStart = GetTempDateValue(sd.Value.MinActualStart, curSd.MinActualStart, LessThanGreaterThan.LessThan);
                        curSd.MaxActualFinish = GetTempDateValue(sd.Value.MaxActualFinish, curSd.MaxActualFinish, LessThanGreaterThan.GreaterThan);

                        curSd.MinBaselineStart = GetTempDateValue(sd.Value.MinBaselineStart, curSd.MinBaselineStart, LessThanGreaterThan.LessThan);
                        curSd.MaxBaselineFinish = GetTempDateValue(sd.Value.MaxBaselineFinish, curSd.MaxBaselineFinish, LessThanGreaterThan.GreaterThan);
                    }
                    else
                    {
                        // The first file to report a code supplies its entry. Later files fold
                        // into that same object.
                        summarizationDictionary.Add(sd.Key, sd.Value);
                    }
                }

                // Only files opened here are closed.
                if (!remoteOpenAlready)
                {
                    remoteProject.Close(Microsoft.Office.Interop.MSProject.PjSaveType.pjDoNotSave);
                }
            }

            // Every merged code is logged, including codes that have no matching task in the main
            // project.
            summarizationDictionary.Select(sd => sd.Value).ToList().ForEach(sd => result.HammockDates.Add(sd));
            // The writes go into prj, which is not saved here.
            result.HammocksMade.AddRange(SetSummarizedDates(prj, summarizationDictionary));

            return result;
        }

        /// <summary>
        /// Computes summary dates from the main project once and writes them into each remote
        /// file's tasks with matching codes.
        /// </summary>
        public HammockSyncResult PostSummarizedDatesToSubprojects(Microsoft.Office.Interop.MSProject.Project prj, IEnumerable<string> remoteProjectAddresses)
        {
            var result = new HammockSyncResult();
            // Summary dates come from the main project only; remote dates are not merged in on
            // this path.
            var summarizationDictionary = GetSummaryDatesDictionary(prj);

            summarizationDictionary.Select(sd => sd.Value).ToList().ForEach(sd => result.HammockDates.Add(sd));

            var prjApp = prj.GetApplication();

            foreach (string remoteAddress in remoteProjectAddresses)
            {
                bool remoteOpenAlready = MSPProjectUtilities.ProjectFileIsOpen(prjApp, remoteAddress);
                // Opened with the flag false and saved on close, since the remote files are
                // changed.
                Microsoft.Office.Interop.MSProject.Project remoteProject = prjApp.OpenProjectFile(remoteAddress, false);

                if (remoteProject != null)
                {
                    // Each remote file's own tasks are matched by code against the main project's
                    // dictionary.
                    result.HammocksMade.AddRange(SetSummarizedDates(remoteProject, summarizationDictionary));
                }

                if (!remoteOpenAlready)
                {
                    remoteProject.Close(Microsoft.Office.Interop.MSProject.PjSaveType.pjSave, _progressKeeper);
                }
            }

            return result;
        }

        #region Helper Methods
        /// <summary>
        /// Collects every task that passes IsTaskNormal and has a non-blank value in the configured
        /// code field, pairing it with that code.
        /// </summary>
        private List<SummarizationTask> GetSummarizationTasks(Microsoft.Office.Interop.MSProject.Project prj)
        {
            var returnSummarizationTasks = new List<SummarizationTask>();

            foreach (Task t in prj.Tasks)
            {
                // Tasks that do not pass this test are skipped even if they carry a code.
                if (MSPTaskUtilities.IsTaskNormal(t))
                {
                    string sumCode = string.Empty;

                    sumCode = t.GetField(this.SummarizationOptions.CodeField);

                    // Blank or whitespace codes mean the task takes no part in summarization.
                    if (!string.IsNullOrWhiteSpace(sumCode))
                    {
                        var sumTask = new SummarizationTask
                        {
                            Code = sumCode,
                            Task = t
                        };

                        returnSummarizationTasks.Add(sumTask);
                    }
                }
            }

            return returnSummarizationTasks;
        }

        /// <summary>
        /// Builds one SummarizationDates per distinct code in prj: the earliest start and latest
        /// finish for custom, actual and baseline dates.
        /// </summary>
        private Dictionary<string, SummarizationDates> GetSummaryDatesDictionary(Microsoft.Office.Interop.MSProject.Project prj)
        {
            var returnDict = new Dictionary<string, SummarizationDates>();
            // The custom start and finish fields are mapped from the StartFinishFields choice in
            // the summarization options.
            var summaryCustomStart = MSPFieldHelper.GetStartField(this.SummarizationOptions.GetSummaryCustomDatesFrom);
            var summaryCustomFinish = MSPFieldHelper.GetFinishField(this.SummarizationOptions.GetSummaryCustomDatesFrom);

            var summarizedTasks = GetSummarizationTasks(prj);
            // Distinct codes, so each code produces exactly one dictionary entry and one progress
            // step.
            var codes = summarizedTasks.Select(rst => rst.Code).Distinct().ToList();

            _progressKeeper.Value = 0;
            _progressKeeper.Message = "Reading data from " + prj.NameWithoutExtension();
            _progressKeeper.Max = codes.Count;

            foreach (string code in codes)
            {
                var tasks = summarizedTasks.Where(st => st.Code == code).ToList();

                // Each extremum considers only tasks that actually hold a date in that field, and
                // is null if none do.
                var minCustomStart = GetDateExtrema(tasks, summaryCustomStart, MinMax.Min);
                var maxCustomFinish = GetDateExtrema(tasks, summaryCustomFinish, MinMax.Max);

                var minActualStart = GetDateExtrema(tasks, PjField.pjTaskActualStart, MinMax.Min);
                var maxActualFinish = GetDateExtrema(tasks, PjField.pjTaskActualFinish, MinMax.Max);

                var minBaselineStart = GetDateExtrema(tasks, PjField.pjTaskBaselineStart, MinMax.Min);
                var maxBaselineFinish = GetDateExtrema(tasks, PjField.pjTaskBaselineFinish, MinMax.Max);

                var sd = new SummarizationDates();

                sd.Code = code;
                // Each extremum is folded against the value a fresh SummarizationDates starts
                // with, by the same min/max rule used when merging files.
                sd.MinCustomStart = GetTempDateValue(minCustomStart, sd.MinCustomStart, LessThanGreaterThan.LessThan);
                sd.MaxCustomFinish = GetTempDateValue(maxCustomFinish, sd.MaxCustomFinish, LessThanGreaterThan.GreaterThan);
                sd.MinActualStart = GetTempDateValue(minActualStart, sd.MinActualStart, LessThanGreaterThan.LessThan);
                sd.MaxActualFinish = GetTempDateValue(maxActualFinish, sd.MaxActualFinish, LessThanGreaterThan.GreaterThan);
                sd.MinBaselineStart = GetTempDateValue(minBaselineStart, sd.MinBaselineStart, LessThanGreaterThan.LessThan);
                sd.MaxBaselineFinish = GetTempDateValue(maxBaselineFinish, sd.MaxBaselineFinish, LessThanGreaterThan.GreaterThan);

                // Add cannot collide, because the codes were made distinct above.
                returnDict.Add(code, sd);

                _progressKeeper.IncrementProgressValue(1);
            }

            return returnDict;
        }

        /// <summary>
        /// Writes the summary dates onto every task in prj whose code appears in the dictionary. A
        /// code with no matching task produces no log, and a task whose code is not in the
        /// dictionary is left untouched.
        /// </summary>
        private List<HammockLog> SetSummarizedDates(Microsoft.Office.Interop.MSProject.Project prj, Dictionary<string, SummarizationDates> summarizationDates)
        {
            var resultList = new List<HammockLog>();

            // The target project's own coded tasks, found through the same code field.
            var tasks = GetSummarizationTasks(prj);

            _progressKeeper.Value = 0;
            _progressKeeper.Message = "Summarizing tasks in " + prj.NameWithoutExtension();
            // One progress step per dictionary code, not per task.
            _progressKeeper.Max = summarizationDates.Count;

            foreach (var summaryDates in summarizationDates)
            {
                // Several tasks may share one code; each receives the same dates.
                var tempTasks = tasks.Where(sT => sT.Code == summaryDates.Key).Select(sT => sT.Task).ToList();

                foreach (Task task in tempTasks)
                {
                    // Each enabled date group adds one log per task, so a task can produce up to
                    // three logs.
                    if (this.SummarizationOptions.SummarizeCustomDates)
                    {
                        resultList.Add(SetSummarizationDates(this.SummarizationOptions.PostSummaryCustomDatesTo, summaryDates.Value.MinCustomStart, summaryDates.Value.MaxCustomFinish, task));

                        // SetSummarizationDates does not know the code, so it is stamped onto the
                        // log that was just added.
                        resultList.Last().Code = summaryDates.Key;
                    }

                    if (this.SummarizationOptions.SummarizeActualDates)
                    {
                        resultList.Add(SetSummarizationDates(this.SummarizationOptions.PostSummaryActualDatesTo, summaryDates.Value.MinActualStart, summaryDates.Value.MaxActualFinish, task));

                        resultList.Last().Code = summaryDates.Key;
                    }

                    if (this.SummarizationOptions.SummarizeBaselineDates)
                    {
                        resultList.Add(SetSummarizationDates(this.SummarizationOptions.PostSummaryBaselineDatesTo, summaryDates.Value.MinBaselineStart, summaryDates.Value.MaxBaselineFinish, task));

                        resultList.Last().Code = summaryDates.Key;
                    }
                }

                _progressKeeper.IncrementProgressValue(1);
            }

            return resultList;
        }

        /// <summary>
        /// Writes one start/finish pair into the chosen fields of t. The returned log shows
        /// DatesSet false unless both writes succeeded.
        /// </summary>
        private HammockLog SetSummarizationDates(StartFinishFields fields, DateTime? startDate, DateTime? finishDate, Task t)
        {
            var hl = new HammockLog
            {
                UniqueID = t.UniqueID,
                Name = t.Name,
                Project = t.Project,
                DateFields = fields.DescriptionAttr(),
                DatesSet = false
            };

            // Both dates must exist and must not be DateTime.MaxValue (start) or DateTime.MinValue
            // (finish); otherwise nothing is written and DatesSet stays false.
            if (startDate.HasValue && startDate != DateTime.MaxValue && finishDate.HasValue && finishDate != DateTime.MinValue)
            {
                PjField startField = MSPFieldHelper.GetStartField(fields);
                PjField finishField = MSPFieldHelper.GetFinishField(fields);

                // A non-default field choice writes both dates as strings into the mapped start
                // and finish fields.
                if (fields != default(StartFinishFields))
                {
                    try
                    {
                        t.SetField2(startField, startDate.ToString());
                        t.SetField2(finishField, finishDate.ToString());

                        hl.DatesSet = true;
                    }
                    catch (System.Exception)
                    {
                        hl.DatesSet = false;
                    }
                }
                else
                {
                    // The default field choice reschedules the task itself rather than writing
                    // into separate date fields.
                    try
                    {
                        // The constraint is cleared to As Soon As Possible before the start is
                        // set.
                        t.ConstraintType = Microsoft.Office.Interop.MSProject.PjConstraint.pjASAP;
                        t.Start = startDate.Value;
                        // The finish is applied through AdjustFinishDate after the start.
                        // Estimated is then cleared so the new duration is not flagged as an
                        // estimate.
                        t.AdjustFinishDate(finishDate.Value);
                        t.Estimated = false;

                        hl.DatesSet = true;
                    }
                    catch (Exception)
                    {
                        hl.DatesSet = false;
                    }
                }
            }

            return hl;
        }

        /// <summary>
        /// Returns the earlier (LessThan) or later (GreaterThan) of two dates, and null when either
        /// is null. Example: LessThan with Mar 1 and Mar 5 gives Mar 1; GreaterThan with Mar 9 and
        /// Mar 5 gives Mar 9.
        /// </summary>
        private DateTime? GetTempDateValue(DateTime? extremaDate, DateTime? objectDateValue, LessThanGreaterThan opp)
        {
            DateTime? tempDate = null;

            // A missing value on either side makes the result null, not the other date.
            if (extremaDate.HasValue && objectDateValue.HasValue)
            {
                // LessThan keeps the earlier date and is used for start dates.
                if (opp == LessThanGreaterThan.LessThan)
                {
                    if (objectDateValue > extremaDate)
                    {
                        tempDate = extremaDate;
                    }
                    else
                    {
                        tempDate = objectDateValue;
                    }
                }

                // GreaterThan keeps the later date and is used for finish dates.
                if (opp == LessThanGreaterThan.GreaterThan)
                {
                    if (objectDateValue < extremaDate)
                    {
                        tempDate = extremaDate;
                    }
                    else
                    {
                        tempDate = objectDateValue;
                    }
                }
            }

            return tempDate;
        }

        /// <summary>
        /// Returns the earliest or latest value of dateField among the given tasks, or null when
        /// none of them has a date there.
        /// </summary>
        private DateTime? GetDateExtrema(List<SummarizationTask> summarizationTasks, PjField dateField, MinMax extrma)
        {
            DateTime? extremaDate = null;
            // Tasks without a date in the field are excluded, so an empty field never counts as an
            // extreme.
            var tasksWithDates = summarizationTasks.Where(st => st.Task.HasDate(dateField)).ToList();

            // With no dated task the result stays null, and callers carry that null through
            // GetTempDateValue.
            if (tasksWithDates.Count > 0)
            {
                if (extrma == MinMax.Min)
                {
                    extremaDate = (DateTime?)tasksWithDates.Min(st => st.Task.GetFieldValue(dateField));
                }

                if (extrma == MinMax.Max)
                {
                    extremaDate = (DateTime?)tasksWithDates.Max(st => st.Task.GetFieldValue(dateField));
                }
            }

            return extremaDate;
        }
        #endregion

        #endregion

        #region One to One

        /// <summary>
        /// Reads one-to-one data from the main project once and copies it into each remote file's
        /// tasks that carry a matching PUID.
        /// </summary>
        public OneToOneSyncResult PostOneToOneDataToSubprojects(Microsoft.Office.Interop.MSProject.Project prj, IEnumerable<string> remoteProjectAddresses)
        {
            var result = new OneToOneSyncResult();
            // Keyed by PUID; the first qualifying task found for each PUID in the main project
            // supplies the data.
            var oneToOnes = GetOneToOneTaskDictionary(prj);

            var prjApp = prj.GetApplication();

            foreach (string remoteAddress in remoteProjectAddresses)
            {
                bool remoteOpenAlready = MSPProjectUtilities.ProjectFileIsOpen(prjApp, remoteAddress);
                // Opened with the flag false and saved on close, because remote tasks are changed.
                Microsoft.Office.Interop.MSProject.Project remoteProject = prjApp.OpenProjectFile(remoteAddress, false);

                if (remoteProject != null)
                {
                    result.TasksSynchronized.AddRange(PostOneToOneDataToProject(oneToOnes, remoteProject));
                }

                // Files that were already open keep their changes unsaved and stay open.
                if (!remoteOpenAlready)
                {
                    remoteProject.Close(Microsoft.Office.Interop.MSProject.PjSaveType.pjSave, _progressKeeper);
                }
            }

            return result;
        }

        /// <summary>
        /// Gathers one-to-one data from every remote file and copies it onto the main project's
        /// tasks with matching PUIDs. The main project is not saved here.
        /// </summary>
        public OneToOneSyncResult GetOneToOneDataFromSubprojects(Microsoft.Office.Interop.MSProject.Project prj, IEnumerable<string> remoteProjectAddresses)
        {
            var result = new OneToOneSyncResult();
            var oneToOnes = new Dictionary<string, OneToOneTaskInfo>();

            var prjApp = prj.GetApplication();

            // Remote files are read in the order given, and that order decides which file supplies
            // a PUID that appears in more than one.
            foreach (string remoteAddress in remoteProjectAddresses)
            {
                bool remoteOpenAlready = MSPProjectUtilities.ProjectFileIsOpen(prjApp, remoteAddress);
                Microsoft.Office.Interop.MSProject.Project remoteProject = prjApp.OpenProjectFile(remoteAddress, true);

                // A file that fails to open contributes nothing.
                foreach (var dict in remoteProject != null ? GetOneToOneTaskDictionary(remoteProject) : new Dictionary<string, OneToOneTaskInfo>())
                {
                    // An earlier file keeps the PUID; later duplicates are ignored.
                    if (!oneToOnes.ContainsKey(dict.Key))
                    {
                        oneToOnes.Add(dict.Key, dict.Value);
                    }
                }

                if (!remoteOpenAlready)
                {
                    remoteProject.Close(Microsoft.Office.Interop.MSProject.PjSaveType.pjDoNotSave);
                }
            }

            // Posting into prj happens once, after every remote file has been read and closed.
            result.TasksSynchronized.AddRange(PostOneToOneDataToProject(oneToOnes, prj));
            return result;
        }


        #region Helper Methods
        /// <summary>
        /// Maps each PUID to the data of the first task that passes IsTaskNormalNonSummary and
        /// carries that PUID in the configured field.
        /// </summary>
        private Dictionary<string, OneToOneTaskInfo> GetOneToOneTaskDictionary(Microsoft.Office.Interop.MSProject.Project prj)
        {
            var returnDict = new Dictionary<string, OneToOneTaskInfo>();

            _progressKeeper.Value = 0;
            _progressKeeper.Message = "Analyzing tasks from " + prj.NameWithoutExtension();
            // Max is the full task count because every task steps the progress, including skipped
            // ones.
            _progressKeeper.Max = prj.Tasks.Count;

            foreach (Task t in prj.Tasks)
            {
                // Tasks that fail IsTaskNormalNonSummary never contribute data.
                if (MSPTaskUtilities.IsTaskNormalNonSummary(t))
                {
                    var pUID = string.Empty;

                    pUID = t.GetField(this.OneToOneOptions.PUIDField);

                    // Blank PUIDs are ignored, and a repeated PUID keeps the first task's data.
                    if (!string.IsNullOrWhiteSpace(pUID) && !returnDict.ContainsKey(pUID))
                    {
                        returnDict.Add(pUID, OneToOneTaskInfo.FromTask(t, pUID));
                    }
                }
                // Incremented for every task, so the bar reaches Max even when most tasks are
                // skipped.
                _progressKeeper.IncrementProgressValue(1);
            }

            return returnDict;
        }

        /// <summary>
        /// Copies data onto every task in prj whose PUID is in the dictionary. Several target tasks
        /// sharing one PUID each receive the same source data.
        /// </summary>
        private List<OneToOneSyncLog> PostOneToOneDataToProject(Dictionary<string, OneToOneTaskInfo> OneToOneTasks, Microsoft.Office.Interop.MSProject.Project prj)
        {
            var resultsList = new List<OneToOneSyncLog>();

            _progressKeeper.Value = 0;
            _progressKeeper.Message = "Syncing tasks in " + prj.NameWithoutExtension();
            _progressKeeper.Max = prj.Tasks.Count;

            foreach (Task t in prj.Tasks)
            {
                if (MSPTaskUtilities.IsTaskNormalNonSummary(t))
                {
                    var pUID = string.Empty;

                    pUID = t.GetField(this.OneToOneOptions.PUIDField);

                    // Tasks without a PUID are never touched and produce no log.
                    if (!string.IsNullOrWhiteSpace(pUID))
                    {
                        // A PUID missing from the source data, or mapped to a null entry, is
                        // skipped without a log.
                        if (OneToOneTasks.TryGetValue(pUID, out var otoTask) && otoTask != null)
                        {
                            resultsList.Add(PostOneToOneDataToTask(t, otoTask));
                        }
                    }
                }
                _progressKeeper.IncrementProgressValue(1);
            }

            return resultsList;
        }

        /// <summary>
        /// Copies the enabled values from match onto t. SyncSuccess is true unless one of the
        /// writes throws.
        /// </summary>
        private OneToOneSyncLog PostOneToOneDataToTask(Task t, OneToOneTaskInfo match)
        {
            var resultsLog = new OneToOneSyncLog
            {
                PUID = match.PUID,
                UniqueID = t.UniqueID,
                Name = t.Name,
                Project = t.Project,
                SyncSuccess = true
            };

            // All writes share one try block, so an exception stops the remaining writes while
            // earlier ones stay applied.
            try
            {
                if (this.OneToOneOptions.SyncActualStarts)
                {
                    if (match.ActualStart.HasValue)
                    {
                        t.ActualStart = match.ActualStart.Value;
                    }
                }

                if (this.OneToOneOptions.SyncActualFinishes)
                {
                    if (match.ActualFinish.HasValue)
                    {
                        t.ActualFinish = match.ActualFinish.Value;
                    }
                }

                // Runs after the actual start copy, so a task that just received an actual start
                // from the source is no longer constrained here.
                if (this.OneToOneOptions.SyncConstraints && !t.HasActualStart())
                {
                    t.ConstraintType = match.ConstraintType;
                    if (match.ConstraintDate.HasValue)
                    {
                        t.ConstraintDate = match.ConstraintDate.Value;
                    }
                }

                // Likewise skipped when the task has an actual finish, including one copied above.
                if(this.OneToOneOptions.SyncDurations && !t.HasActualFinish())
                {
                    // The duration is assigned from the source's DurationMinutes value.
                    t.Duration = match.DurationMinutes;
                }

                // Physical percent complete is copied whenever the option is on, whatever the
                // task's actuals.
                if (this.OneToOneOptions.SyncPhysicalPercentCompletes)
                {
                    t.PhysicalPercentComplete = match.PhysicalPercentComplete;
                }
                
            }
            catch (Exception)
            {
                // The failure is recorded and not rethrown, so the remaining tasks are still
                // synchronized.
                resultsLog.SyncSuccess = false;
            }

            return resultsLog;
        }

        #endregion

        #endregion

        /// <summary>
        /// Chooses whether GetTempDateValue keeps the earlier or the later of two dates.
        /// </summary>
        private enum LessThanGreaterThan
        {
            LessThan = 0,
            GreaterThan = 1
        }

        /// <summary>
        /// Chooses whether GetDateExtrema returns the earliest or the latest value of a field.
        /// </summary>
        private enum MinMax
        {
            Min = 0,
            Max = 1
        }
    }
}
