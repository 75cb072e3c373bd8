/*
 * Toolbox commands that act on the active Microsoft Project selection: jumping to a Unique ID,
 * bulk text edits on selected cells, merging selected tasks, linking tasks to a common dependency
 * and removing redundant logic. Every text command goes through EditAllSelectedCells, which
 * applies a string transform to each selected task and field and writes back only values that
 * changed. Prefix and suffix text come from the GetPrefixText and GetSuffixText prompts and are
 * passed to AddCommonPrefix and AddCommonSuffix. MergeSelectedTasks checks the selection step by
 * step and stops with a message at the first blocking condition. Redundant logic removal is handed
 * to the injected RedundantLogicRemover.
 */
using Exception = System.Exception;
using MSProjectUtilities;
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Office.Interop.MSProject;
using Task = Microsoft.Office.Interop.MSProject.Task;
using System.Windows.Forms;
using System.Windows;
using MSProjectUtilities.Events;
using MSProjectUtilities.Models;
using CyraVik.Common.Forms.Utilities;

namespace TalteRo.Toolbox
{
    public partial class SSIToolbox : ISSIToolbox
    {
        readonly RedundantLogicRemover _rlr;
        #region Constructors and Initialization

        public SSIToolbox(IMSPHelper mspHelper, RedundantLogicRemover rlr)
        {
            _mspHelper = mspHelper;
            _rlr = rlr;
        }
        #endregion
        #region UI Helper Methods

        public void GotoUniqueID()
        {
            var result = SSIInputBox.Show("Goto Unique ID", "Enter the Unique ID to goto:").UserInput;
            // Input that is not an integer, including an empty or cancelled prompt, makes the
            // command do nothing.
            if (int.TryParse(result, out int uid))
            {
                // The lookup is only there to see whether the Unique ID exists: Tasks.UniqueID[uid]
                // throws a COMException when it does not.
                try
                {
                    Task tsk = _mspHelper.Application.ActiveProject.Tasks.UniqueID[uid];
                }
                catch (System.Runtime.InteropServices.COMException ex)
                {
                    System.Windows.Forms.MessageBox.Show("The Unique ID entered does not exist in the active project", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }

                // Searches the Unique ID column of the task view for the raw text the user typed.
                MSPViewUtilities.FindValueInTaskView(_mspHelper.Application.ActiveProject,
                                                     PjField.pjTaskUniqueID,
                                                     result);
            }
        }
        #endregion

        #region "Text Editing Functions"
        private void EditAllSelectedCells(Func<string, string> function)
        {
            Task[] tArray;
            List rList;
            int count;

            //catch unselected cells
            try
            {
                // Any failure reading the selection, such as nothing being selected, ends the edit
                // silently.
                tArray = _mspHelper.Application.ActiveSelection.Tasks.ToArray();
                count = _mspHelper.Application.ActiveSelection.FieldIDList.Count;
                rList = _mspHelper.Application.ActiveSelection.FieldIDList;
            }
            catch (Exception)
            {
                return;
            }

            foreach (Task t in tArray)
            {
                if (!(t is null))
                {
                    // FieldIDList is indexed from 1, so the loop runs from 1 to count inclusive.
                    for (int i = 1; i <= count; i++)
                    {
                        // Each entry is turned into text and parsed as an int to get the PjField
                        // constant.
                        PjField pField = (PjField)int.Parse(rList[i].ToString());
                        pField = MSPFieldHelper.GetCorrectedField(pField);
                        string val = t.GetField(pField);

                        string retVal = function(val);
                        // Only changed values are written. For example, trimming " Design " writes
                        // "Design", while a cell already holding "Design" is left alone.
                        if (retVal != val) t.TrySetField2(pField, retVal);
                    }
                }
            }

        }
        public void TrimText()
        {
            EditAllSelectedCells((val) =>
            {
                val = val.Trim();
                return val;
            });
        }

        public void MakeTextProperCase()
        {
            EditAllSelectedCells(val =>
            {
                // ToTitleCase makes "pour footing" into "Pour Footing" but leaves all-capital
                // words such as "HVAC" unchanged.
                val = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(val);
                return val;
            });
        }

        public void AddCommonPrefix(string prefix)
        {
            EditAllSelectedCells(val =>
            {
                // Concatenating a null prefix gives back the same text, so no cell is written.
                val = prefix + val;
                return val;
            });
        }
        public void AddCommonSuffix(string suffix)
        {
            EditAllSelectedCells(val =>
            {
                val = val + suffix;
                return val;
            });
        }
        public string GetPrefixText()
        {
            return SSIInputBox.Show("Add Common Prefix", "Enter text to add to the beginning of each selected cells' text\n" +
                                                         "Note- Add a space or character at the end of your prefix if needed").UserInput;
        }
        public string GetSuffixText()
        {
            return SSIInputBox.Show("Add Common Suffix", "Enter text to add to the end of each selected cells' text\n" +
                                                       "Note- Add a space or character at the beginning of your suffix if needed").UserInput;
        }
        public void ReplaceText(string oldText, string newText)
        {
            EditAllSelectedCells(val =>
            {
                // The match is case-sensitive. String.Replace throws for a null or empty oldText,
                // and that exception is not caught in EditAllSelectedCells.
                val = val.Replace(oldText, newText);
                return val;
            });
        }
        #endregion
        #region Functions
        /// <summary>
        /// Returns the merged task, or null whenever the merge is refused, cancelled or fails.
        /// </summary>
        public Task MergeSelectedTasks()
        {
            Task retTask = null;
            if(!_mspHelper.Application.ActiveSelectionHasTasks())
            {
                System.Windows.Forms.MessageBox.Show("You must select some tasks to merge to use this feature", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return retTask;
            }
            Task[] tsks = _mspHelper.Application.ActiveSelection.Tasks.ToArray();
            // Checks run in order: no selection, any summary task, any started task, then the
            // baseline prompt. The first one that applies ends the merge.
            if(tsks.Any(t => t.Summary))
            {
                System.Windows.Forms.MessageBox.Show("You cannot commit a merge with summary tasks.", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return retTask;
            }
            if(tsks.Any(t => t.HasActualStart()))
            {
                System.Windows.Forms.MessageBox.Show("You cannot commit a merge with tasks that have started.", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return retTask;
            }
            bool canMerge = true;
            if (tsks.Any(t => t.HasBaseline(PjBaselines.pjBaseline)))
            {
                // Answering No here cancels the merge before the name prompt is shown.
                if(System.Windows.Forms.MessageBox.Show("Some of the tasks selected to merege have baseline values set. " +
                                                        "All baseline information will be lost once the merge completes. Are you sure you would like to continue?",
                                                        "CyraVik", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
                {
                    canMerge = false;
                }
            }

            if (!canMerge) return retTask;

            var inputBox = SSIInputBox.Show("Merge Tasks", "Enter the name you would like for the merged task");
            // Cancelling the name prompt returns null without merging.
            if (!inputBox.OK) return null;

            try
            {
                retTask = _mspHelper.Application.ActiveSelection.Tasks.Merge(inputBox.UserInput, _mspHelper.MultiProject);
            }
            catch (Exception ex)
            {
                // On failure the optimizer's OptimizeEnd is called before the error message, and
                // null is returned.
                _mspHelper.Optimizer.OptimizeEnd();
                System.Windows.Forms.MessageBox.Show("Unable to merge tasks", "CyraVik", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return retTask;
            }
            return retTask;
        }
        #endregion
        #region General Functions
        /// <summary>
        /// Links each task in tsks to dep, either as a predecessor or as a successor depending on
        /// depCat. A null tsks or dep does nothing. Errors are swallowed per task, so one failed
        /// link does not stop the rest.
        /// </summary>
        public static void AddCommonDependency(Tasks tsks, Task dep, PjTaskLinkType linkType, MSPDependencyDirection depCat, Prism.Events.IEventAggregator ea = null)
        {
            if (tsks != null && dep != null)
            {
                foreach (Task tsk in tsks)
                {
                    try
                    {
                        if (depCat == MSPDependencyDirection.Predecessor)
                        {
                            tsk.LinkPredecessors(dep, linkType);
                        }
                        if (depCat == MSPDependencyDirection.Successor)
                        {
                            tsk.LinkSuccessors(dep, linkType);
                        }
                        // The event is published only when an aggregator was supplied and the
                        // active project has zero subprojects. If ActiveProject or Subprojects is
                        // null, the comparison is false and nothing is published.
                        if (tsk.GetApplication().ActiveProject?.Subprojects?.Count == 0 && !(ea is null))
                        {
                            var evt = ea.GetEvent<DepenedencyAddedViaCodeEvent>();
                            var model = new AddedDependencyModel()
                            {
                                MainTask = tsk,
                                DependencyTask = dep,
                                DependencyCategory = depCat,
                                DependencyType = linkType
                            };
                            evt.Publish(model);
                        }
                    }
                    catch (Exception)
                    {
                        // ignored
                    }
                }
            }
        }

       public List<RemovedRededundantDependencyModel> RemoveRedundantLogic(Project prj, Task[] tList)
        {
            // Hands the work to the injected remover and returns its list of removed dependencies
            // as is.
            return _rlr.RemoveRedundantLogic(prj, tList);
        }
        #endregion
    }
}
