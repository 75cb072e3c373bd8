/*
 * Links handoff tasks in an MS Project plan. It collects every handoff from the project and can
 * first copy each handoff's finish date into a configured field. It then groups the handoffs by
 * handoff code and, for each code, either logs the side that is missing or links every giver as a
 * finish-to-start predecessor of every receiver. Receiver milestones can also be marked complete
 * once all their givers are done. Both BaseOptions and LinkOptions are read throughout, and
 * InitializeSettings loads them from a project.
 */
using Exception = System.Exception;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.MultiProject;
using MSPTask = Microsoft.Office.Interop.MSProject.Task;
using CyraVik.Common.ProgressIndication;
using MSProjectUtilities;
using System;
using System.Collections.Generic;
using System.Linq;
using CyraVik.Common;

namespace TalteRo.MultiProject
{
    public partial class MasterProjectLinker : MultiProjectToolBase, IMasterProjectLinker
    {
        /// <summary>
        /// BaseOptions goes to the base class, while LinkOptions is built here from the ssiApp
        /// instance and the other collaborators are kept for later calls.
        /// </summary>
        public MasterProjectLinker(IMultiProjectHandoffSettings baseOptions, IProgressKeeper progressKeeper, IMSPIntegratedProjectHelper mph, IMultiProjectHandoffGeneral handoffGeneral, IAldeTix ssiApp) : base(baseOptions)
        {
            LinkOptions = new MasterProjectLinkerSettings(ssiApp);

            _progressKeeper = progressKeeper;
            _mph = mph;
            _handoffGeneral = handoffGeneral;
        }

        /// <summary>
        /// Loads both option sets from the same project, so giver and receiver names and link
        /// choices reflect that project's stored properties.
        /// </summary>
        public void InitializeSettings(Project prj)
        {
            BaseOptions.InitializeProperties(prj);
            LinkOptions.InitializeProperties(prj);
        }

        public MasterProjectLinkResult LinkHandoffs(Project prj)
        {
            var result = new MasterProjectLinkResult();

            var allHandoffs = _handoffGeneral.GetAllHandoffs(prj, true);

            // With no handoffs, an empty result is returned and the progress keeper is left
            // untouched.
            if (!allHandoffs.Any())
            {
                return result;
            }

            if (LinkOptions.CopyHandoffDates)
            {
                allHandoffs.ForEach(handoff => 
                {
                    // The date is stored as the string form of Finish, not as a date value.
                    string handoffDate = handoff.Task.Finish.ToString();
                    handoff.Task.SetField2(LinkOptions.DateCopyField, handoffDate);
                });
            }

            // Progress counts distinct codes, not handoffs: five handoffs sharing two codes give a
            // maximum of 2.
            var handoffCodes = allHandoffs.Select(handoff => handoff.HandoffCode).Distinct().ToList();

            _progressKeeper.Max = handoffCodes.Count;
            _progressKeeper.Value = 0;
            _progressKeeper.Message = "Linking handoffs...";

            foreach (var code in handoffCodes)
            {
                var givers = new List<Handoff>();
                var receivers = new List<Handoff>();

                // A handoff flagged as both Giver and Receiver lands in both lists.
                // LinkGiverToReceiver then skips pairing its task with itself.
                givers = allHandoffs.Where(handoff => handoff.HandoffCode == code && handoff.Giver).ToList();
                receivers = allHandoffs.Where(handoff => handoff.HandoffCode == code && handoff.Receiver).ToList();

                // A code with two receivers and no givers yields two MissingGivers entries and no
                // links. A code that has both sides yields none.
                var missingGivers = CheckForMissingHandoffs(givers, receivers, HandoffType.Giver);
                var missingReceivers = CheckForMissingHandoffs(givers, receivers, HandoffType.Receiver);

                result.MissingGivers.AddRange(missingGivers);
                result.MissingReceivers.AddRange(missingReceivers);

                // Codes whose handoffs are neither givers nor receivers pass this test with empty
                // lists, so no links are attempted for them.
                if (missingGivers.Count == 0 && missingReceivers.Count == 0)
                {
                    foreach (var receiver in receivers)
                    {
                        // Every giver is linked to every receiver: two givers and three receivers
                        // give six link attempts.
                        foreach (var giver in givers)
                        {
                            var foundLink = LinkGiverToReceiver(receiver, giver);
                            if (foundLink != null)
                            {
                                result.FoundLinks.Add(foundLink);
                            }
                        }

                        // Only untouched milestones qualify, meaning zero duration and no actual
                        // start or finish yet.
                        if (LinkOptions.MarkReceiverMilestonesComplete == true && receiver.Task.Duration == 0 && !receiver.Task.HasActualStart() && !receiver.Task.HasActualFinish())
                        {
                            if (givers.All(g => g.Task.PercentComplete == 100))
                            {
                                // The predecessors include the links just made above. Any
                                // predecessor that is not one of this code's givers blocks the
                                // update.
                                var receiverPredecessors = receiver.Task.PredecessorTasks.ToArray().Select(t => _mph.GetTaskUID(t)).ToList();
                                var giverUIDs = givers.Select(g => _mph.GetTaskUID(g.Task)).ToList();

                                if (receiverPredecessors.All(uid => giverUIDs.Contains(uid)))
                                {
                                    // The receiver takes the latest giver finish: if the givers
                                    // finished on Monday and Wednesday, the receiver starts and
                                    // finishes on Wednesday.
                                    DateTime maxFinish = givers.Max(g => g.Task.ActualFinish);

                                    receiver.Task.ActualStart = maxFinish;
                                    receiver.Task.ActualFinish = maxFinish;
                                }
                            }
                        }
                    }
                }

                // One step is counted per code, including codes skipped for missing handoffs.
                _progressKeeper.IncrementProgressValue(1, "");
            }

            return result;
        }

        /// <summary>
        /// checkType names the side being checked for absence. For Giver, each receiver is logged
        /// when there are no givers. Nothing is returned unless one side has entries and the other
        /// has none.
        /// </summary>
        private List<MissingLinkLog> CheckForMissingHandoffs(List<Handoff> givers, List<Handoff> receivers, HandoffType checkType)
        {
            var missingLinks = new List<MissingLinkLog>();

            List<Handoff> sourceHandoffs = new List<Handoff>();
            List<Handoff> opposingHandoffs = new List<Handoff>();
            var errorMessage = string.Empty;

            if (checkType == HandoffType.Giver)
            {
                sourceHandoffs = receivers;
                opposingHandoffs = givers;
                errorMessage = $"No {BaseOptions.GiverName}s found for this {BaseOptions.ReceiverName}";
            }

            if (checkType == HandoffType.Receiver)
            {
                sourceHandoffs = givers;
                opposingHandoffs = receivers;
                errorMessage = $"No {BaseOptions.ReceiverName}s found for this {BaseOptions.GiverName}";
            }

            if (sourceHandoffs.Any() && !opposingHandoffs.Any())
            {
                foreach (var sourceHandoff in sourceHandoffs)
                {
                    missingLinks.Add(new MissingLinkLog() { 
                        HandoffCode = sourceHandoff.HandoffCode,
                        HandoffUID = _mph.GetTaskUID(sourceHandoff.Task),
                        ErrorMessage = errorMessage
                    });

                    if (LinkOptions.LogLinkNotes)
                    {
                        // The same message is written to every source task, so each one shows why
                        // it stayed unlinked.
                        sourceHandoff.Task.SetField2(LinkOptions.LinkLogField, errorMessage);
                    }
                }
            }

            return missingLinks;
        }

        private FoundLinkLog LinkGiverToReceiver(Handoff receiver, Handoff giver)
        {
            // Returns null for a self-pairing, so the caller adds nothing to FoundLinks.
            if (receiver.Task == giver.Task) { return null; }

            // The log is filled before linking, so UIDs and names are recorded even when the link
            // fails.
            var foundLink = new FoundLinkLog()
            {
                HandoffCode = giver.HandoffCode,
                FromUID = _mph.GetTaskUID(giver.Task),
                FromName = giver.Task.Name,
                ToUID = _mph.GetTaskUID(receiver.Task),
                ToName = receiver.Task.Name,
            };

            // Any exception from LinkPredecessors becomes a failed log entry, so the remaining
            // pairs and codes are still processed.
            try
            {
                receiver.Task.LinkPredecessors(giver.Task, PjTaskLinkType.pjFinishToStart);
                foundLink.Message = "Link successfully made";
                foundLink.Success = true;
            }
            catch (Exception ex)
            {
                foundLink.Message = $"Link error: {ex.Message}";
                foundLink.Success = false;
            }

            if (foundLink.Success)
            {
                if (LinkOptions.LogLinkNotes)
                {
                    // Both ends of a successful link get a timestamped note in the same log field.
                    giver.Task.SetField2(LinkOptions.LinkLogField, $"Link successfully made @ {DateTime.Now.ToShortDateString()} {DateTime.Now.ToShortTimeString()}");
                    receiver.Task.SetField2(LinkOptions.LinkLogField, $"Link successfully made @ {DateTime.Now.ToShortDateString()} {DateTime.Now.ToShortTimeString()}");
                }

                if (!LinkOptions.KeepExistingConstraints)
                {
                    // Setting As Soon As Possible clears any date constraint on the receiver, so
                    // its schedule follows the new link. This only happens when
                    // KeepExistingConstraints is off.
                    receiver.Task.ConstraintType = PjConstraint.pjASAP;
                }
            }
            else
            {
                if (LinkOptions.LogLinkNotes)
                {
                    // Both tasks record the failure text captured from the exception.
                    giver.Task.SetField2(LinkOptions.LinkLogField, $"Link error: {foundLink.Message}");
                    receiver.Task.SetField2(LinkOptions.LinkLogField, $"Link error: {foundLink.Message}");
                }
            }

            return foundLink;
        }
    }
}
