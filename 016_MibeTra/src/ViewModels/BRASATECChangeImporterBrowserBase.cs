/*
 * Lets the user pick a tracked-change file, deserializes it into `ImportableChanges`, cleans those
 * changes against the active project and hands them to the subclass through
 * `AcceptImportableChanges`. Cleaning needs the project-level settings and the UID dictionary
 * loaded first. Cleaning may call back into a mismatched-resource dialog, whose close handler can
 * clear `_canProceedImportingChanges` to stop the import. `IsBusy` disables the browse command
 * while an import runs. A multi-file path merges several files, ordered by `PublishTime`, into one
 * combined set using the merge helpers at the end.
 */
using MSProjectUtilities;
using Prism.Commands;
using Prism.Regions;
using CyraVik.Common.FileServices;
using CyraVik.Common.Forms.ViewModels;
using TalteRo.ChangeTracking;
using TalteRo.ChangeTracking.Dependnecies;
using TalteRo.ChangeTracking.Importing;
using TalteRo.ChangeTracking.Tasks;
using MibeTra.Views;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace MibeTra.ViewModels
{
	public abstract partial class BRASATECChangeImporterBrowserBase : BRASATECChangeImporterViewModelBase
	{
		public BRASATECChangeImporterBrowserBase(IMSPHelper mspHelper, IRegionManager regionManager, ISSIChangeImporter changeImporter) : base(mspHelper, regionManager, changeImporter)
		{
			// Makes the command re-query `CanExecute` whenever `IsBusy` changes, so the browse
			// button disables itself during an import.
			BrowseForTrackedChangesCommand.ObservesProperty(() => IsBusy);
		}
		/// <summary>
		/// Receives only change sets whose `HasTrackedChanges` is true; empty sets are reported to
		/// the user instead of being passed on.
		/// </summary>
		protected abstract void AcceptImportableChanges(ImportableChanges changes);

		#region Commands ================================================================================================
		#region BrowseForTrackedChanges
		/// <summary>
		/// Created lazily on first access and reused afterwards, so `ObservesProperty` in the
		/// constructor and later bindings all see the same instance.
		/// </summary>
		public DelegateCommand BrowseForTrackedChangesCommand =>
			_browseForTrackedChangesCommand ?? (_browseForTrackedChangesCommand = new DelegateCommand(ExecutebrowseForTrackedChangesCommand, CanExecutebrowseForTrackedChangesCommand));

		private void ExecutebrowseForTrackedChangesCommand()
		{
			// Set before the file dialog opens so the command cannot be re-entered while browsing
			// or importing.
			IsBusy = true;
			string tcsFilePath = FileHelper.BrowseForFile("Browse for recorded changes", "Tracked Change files (*.tcs*)|*.tcs*");
			// `File.Exists` is false for a null or empty path, so a cancelled browse skips the
			// import and, being blank, also skips the error below.
			if (File.Exists(tcsFilePath))
			{
				try
				{
					// Read errors from `File.ReadAllText` inside `DeserializeTCSFile` are not
					// caught there, so they land in this catch and show the generic message.
					DeserializeTCSFile(tcsFilePath);
				}
				catch (Exception)
				{
					MessageBox.Show("The file selected could not be read or imported. Please choose a different file.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
			else if (!string.IsNullOrWhiteSpace(tcsFilePath))
			{
				MessageBox.Show("The file selected is no longer exists. Please choose a different file.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			// Reached on every path out of the browse, including the early returns inside
			// `DeserializeTCSFile`, so the command is always re-enabled.
			IsBusy = false;
		}

		private bool CanExecutebrowseForTrackedChangesCommand()
		{
			return !IsBusy;
		}

		protected void DeserializeTCSFile(string filePath)
		{
			#region Step #1 Deserialize TCS then clean ImportableChanges
			// Read outside the try block, so I/O failures propagate to the caller rather than
			// being reported as an invalid file.
			string tcsFileContent = File.ReadAllText(filePath);
			ImportableChanges importableChanges = null;
			// The catch does not rethrow, so the cursor is restored below whether deserialization
			// succeeded or failed.
			Cursor.Current = Cursors.WaitCursor;
			try
			{
				importableChanges = TrackedChanges.DeSerialize<ImportableChanges>(tcsFileContent);
			}
			catch (Exception)
			{
				MessageBox.Show("The file selected is not a valid tracked changes file. Please choose a different file.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}

			Cursor.Current = Cursors.Default;
			// Covers both a deserializer exception, which leaves the variable null, and a
			// deserializer that returns null.
			if (importableChanges == null)
			{
				MessageBox.Show("The file selected is not a valid tracked changes file. Please choose a different file.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
				IsBusy = false;
				return;
			}


			// Reset before cleaning because the resource-mismatch callback invoked during cleaning
			// may set it to false.
			_canProceedImportingChanges = true;
            // Settings and the UID dictionary must be loaded before `CleanChangesForImport`, which
            // receives both as arguments.
            _changeImporter.Settings.GetProjectLevelSettings();

			_changeImporter.LoadUidDictionary();
			// Passes `ShowMismatchedResourceReplacerDialog` as the handler for resource mismatches
			// found while cleaning against the active project.
			importableChanges.CleanChangesForImport(_mspHelper.Application.ActiveProject, _changeImporter.GetUidDictionary(), _changeImporter.Settings, ShowMismatchedResourceReplacerDialog);
			// Only reflects the dialog outcome if `AfterMismatchesResolved` has run by the time
			// `CleanChangesForImport` returns.
			if (!_canProceedImportingChanges)
			{
				return;
			}

			if (importableChanges.HasTrackedChanges)
			{
				AcceptImportableChanges(importableChanges);
			}
			else
			{
				MessageBox.Show("The file selected does contain any changes that can be replicated in this file.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
			#endregion
		}

		/// <summary>
		/// Warns first, then opens the replacer dialog with the mismatches under the key
		/// "MismatchedResources", the same key `AfterMismatchesResolved` reads back.
		/// </summary>
		protected void ShowMismatchedResourceReplacerDialog(IEnumerable<MismatchedResource> mismatches)
		{
			MessageBox.Show("There are changes in the TCS file that contain references resources that are different" +
				" in this project.\n\nThese mismatches need to be resolved before the changes can be imported. Please resolve the mismatches in the next dialog.",
				"BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);

			var parameters = new Prism.Services.Dialogs.DialogParameters();
			parameters.Add("MismatchedResources", mismatches);

			ViewHelper.ShowDialogWindowCenter("MismatchedResourceReplacer", parameters, AfterMismatchesResolved, true);
		}

		/// <summary>
		/// Any result other than OK, such as closing or cancelling the dialog, blocks the import by
		/// clearing the proceed flag.
		/// </summary>
		private void AfterMismatchesResolved(Prism.Services.Dialogs.IDialogResult result)
		{
			if (result.Result == Prism.Services.Dialogs.ButtonResult.OK)
			{
				IEnumerable<MismatchedResource> mismatchedResulst = result.Parameters.GetValue<IEnumerable<MismatchedResource>>("MismatchedResources");
			}
			else
			{
				MessageBox.Show("Mismatched resources need to be resolved before changes can be imported. Please try again or select a different TCS file to import.",
				"BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
                _canProceedImportingChanges = false;				
			}
		}

		#region not in use
		/// <summary>
		/// Multi-file variant: gathers every selected path that no longer exists, reports them all
		/// in one message, and imports whatever remains.
		/// </summary>
		private void ExecutebrowseForTrackedChangesCommand2()
		{
			IsBusy = true;
			var tcsFilePaths = FileHelper.BrowseForFiles("Browse for recorded changes", "Tracked Change files (*.tcs*)|*.tcs*").ToList();
			List<string> missingFiles = new List<string>();
			foreach (var stcs in tcsFilePaths)
			{
				if (!File.Exists(stcs))
				{
					missingFiles.Add(stcs);
				}
			}

			if (missingFiles.Count > 0)
			{
				string msg = string.Empty;
				foreach (string s in missingFiles)
				{
					// Safe to remove here because the loop iterates `missingFiles`, not
					// `tcsFilePaths`.
					tcsFilePaths.Remove(s);
					msg += $"\"{s}\"{System.Environment.NewLine}";
				}
				MessageBox.Show($"The following files selected no longer exists:\n\n{msg} Please choose different files.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			if (tcsFilePaths.Any())
			{
				DeserializeTCSFiles(tcsFilePaths);
			}
			IsBusy = false;
		}

		private bool CanExecutebrowseForTrackedChangesCommand2()
		{
			return !IsBusy;
		}

		/// <summary>
		/// Deserializes each file, lets the user decide what to do about invalid ones, then merges
		/// all valid sets into one `ImportableChanges` before handing it to the subclass.
		/// </summary>
		protected void DeserializeTCSFiles(IEnumerable<string> filePaths)
		{
			List<ImportableChanges> importedTrackedChangesList = new List<ImportableChanges>();
			List<string> invalidFiles = new List<string>();

			foreach (var f in filePaths)
			{
				// Not inside the try, so a read failure aborts the whole method instead of marking
				// the file invalid.
				string tcsFileContent = File.ReadAllText(f);

				ImportableChanges importedTrackedChanges = null;
				try
				{
					importedTrackedChanges = TrackedChanges.DeSerialize<ImportableChanges>(tcsFileContent);
				}
				catch (Exception)
				{
					invalidFiles.Add(f);
				}
				if (importedTrackedChanges != null)
				{
					importedTrackedChangesList.Add(importedTrackedChanges);
				}
			}

			if (invalidFiles.Count > 0)
			{
				// Example: three files selected, all three invalid, stops here; with one invalid
				// of three, the user is asked whether to continue with the other two.
				if (invalidFiles.Count == Enumerable.Count(filePaths))
				{
					MessageBox.Show("None of the files selected are not valid tracked changes files. Please choose a different files.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
					IsBusy = false;
					return;
				}
				else
				{
					string msg = string.Empty;
					foreach (string i in invalidFiles)
					{
						msg += $"\"{i}\"{System.Environment.NewLine}";
					}
					DialogResult result = MessageBox.Show($"The following files are not valid tracked changes files:\n\n{msg} Would you like to continue with the files that are valid?",
						"BRASATEC Tools", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation);
					if (result == DialogResult.No)
					{
						IsBusy = false;
						return;
					}
				}

			}

			ImportableChanges importedCombinedTrackedChanges = new ImportableChanges();
			// Oldest first, so field and dependency values from later files overwrite earlier
			// ones, while dictionary entries keep the first value seen.
			importedTrackedChangesList = importedTrackedChangesList.OrderBy(x => x.PublishTime).ToList();

			foreach (var importedFileTrackedChanges in importedTrackedChangesList)
			{

				CombineAddedOrDeletedEntries(importedFileTrackedChanges.DeletedTasks, importedCombinedTrackedChanges.DeletedTasks);
				CombineAddedOrDeletedEntries(importedFileTrackedChanges.AddedTasks, importedCombinedTrackedChanges.AddedTasks);

				foreach (var importedChangedTask in importedFileTrackedChanges.ChangedTasks.Values)
				{
					// Tasks are matched by `TrackingUniqueID` across files; an unmatched task is
					// added whole, keyed by that ID.
					if (importedCombinedTrackedChanges.ChangedTasks.Select(x => x.Value.TrackingUniqueID).Contains(importedChangedTask.TrackingUniqueID))
					{
						var combinedTrackedChanges = importedCombinedTrackedChanges.ChangedTasks.Where(x => x.Value.TrackingUniqueID == importedChangedTask.TrackingUniqueID).FirstOrDefault().Value;

						CombineAddedOrDeletedEntries(importedChangedTask.DeletedPredecessors, combinedTrackedChanges.DeletedPredecessors);
						CombineAddedOrDeletedEntries(importedChangedTask.DeletedSuccessors, combinedTrackedChanges.DeletedSuccessors);
						CombineAddedOrDeletedEntries(importedChangedTask.AddedPredecessors, combinedTrackedChanges.AddedPredecessors);
						CombineAddedOrDeletedEntries(importedChangedTask.AddedSuccessors, combinedTrackedChanges.AddedSuccessors);

						// The list merges update shared entry objects in place; the dictionary
						// merges that follow add keys the combined task does not yet have.
						CombineChangedFields(importedChangedTask.ChangedFieldValues.Values.ToList(), combinedTrackedChanges.ChangedFieldValues.Values.ToList());
						CombineChangedDependencies(importedChangedTask.ChangedPredecessors.Values.ToList(), combinedTrackedChanges.ChangedPredecessors.Values.ToList());
						CombineChangedDependencies(importedChangedTask.ChangedSuccessors.Values.ToList(), combinedTrackedChanges.ChangedSuccessors.Values.ToList());
						CombineAddedOrDeletedEntries(importedChangedTask.ChangedFieldValues, combinedTrackedChanges.ChangedFieldValues);
						CombineAddedOrDeletedEntries(importedChangedTask.ChangedPredecessors, combinedTrackedChanges.ChangedPredecessors);
						CombineAddedOrDeletedEntries(importedChangedTask.ChangedSuccessors, combinedTrackedChanges.ChangedSuccessors);
					}
					else
					{
						importedCombinedTrackedChanges.ChangedTasks.Add(importedChangedTask.TrackingUniqueID, importedChangedTask);
					}
				}
			}


			if (importedCombinedTrackedChanges.HasTrackedChanges)
			{
				AcceptImportableChanges(importedCombinedTrackedChanges);
			}
			else
			{
				MessageBox.Show("The file selected does contain any changes that can be replicated in this file.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		#endregion

        /// <summary>
        /// For a field already recorded, copies the later file's `CurrentValue` onto the existing
        /// entry; otherwise appends the imported entry. The ID snapshot is taken once before the
        /// loop.
        /// </summary>
        private void CombineChangedFields(IList<ChangedFieldValue<IEditablePrjTask>> importedChangedFieldsList, IList<ChangedFieldValue<IEditablePrjTask>> combinedChangedFieldsList)
        {
            List<int> recordedFieldsList = combinedChangedFieldsList.Select(x => x.RecordedField).ToList();
            foreach (var importedChangedField in importedChangedFieldsList)
            {
                if (recordedFieldsList.Contains(importedChangedField.RecordedField))
                {
                    combinedChangedFieldsList.Where(x => x.RecordedField == importedChangedField.RecordedField).FirstOrDefault().CurrentValue = importedChangedField.CurrentValue;
                }
                else
                {
                    combinedChangedFieldsList.Add(importedChangedField);
                }
            }
        }

        /// <summary>
        /// Matches dependencies by `TrackingUniqueID`. For a matched dependency, the imported
        /// current type replaces the combined one only when it differs from both the combined
        /// original and the combined current. For example, original A, current B and imported C
        /// gives C. Lag strings follow the same rule.
        /// </summary>
        private void CombineChangedDependencies(IList<ChangedPrjDependency> importedChangedDepsList, IList<ChangedPrjDependency> combinedChangedDepsList)
        {
            List<string> depUniqueIDs = combinedChangedDepsList.Select(x => x.TrackingUniqueID).ToList();
            foreach (var importedChangedDep in importedChangedDepsList)
            {
                if (depUniqueIDs.Contains(importedChangedDep.TrackingUniqueID))
                {
                    var combinedChangedDep = combinedChangedDepsList.Where(x => x.TrackingUniqueID == importedChangedDep.TrackingUniqueID).FirstOrDefault();
                    if (combinedChangedDep.OriginalType != importedChangedDep.CurrentType)
                    {
                        if (combinedChangedDep.CurrentType != importedChangedDep.CurrentType)
                        {
                            combinedChangedDep.CurrentType = importedChangedDep.CurrentType;
                        }
                    }
                    if (combinedChangedDep.OriginalLagString != importedChangedDep.CurrentLagString)
                    {
                        if (combinedChangedDep.CurrentLagString != importedChangedDep.CurrentLagString)
                        {
                            combinedChangedDep.CurrentLagString = importedChangedDep.CurrentLagString;
                        }
                    }
                }
                else
                {
                    combinedChangedDepsList.Add(importedChangedDep);
                }
            }
        }

        /// <summary>
        /// Appends every imported item with no duplicate check.
        /// </summary>
        private void CombineAddedOrDeletedChanges<T>(IEnumerable<T> importedChangedDeps, IList<T> combinedChangedDeps)
		{
			foreach (T ad in importedChangedDeps)
			{
				combinedChangedDeps.Add(ad);
			}

		}

		/// <summary>
		/// Adds only keys missing from the combined dictionary, so on a duplicate key the value
		/// already there, from the earlier file, is kept.
		/// </summary>
		private void CombineAddedOrDeletedEntries<TKey, T>(IDictionary<TKey, T> importedChanges, IDictionary<TKey, T> combinedChanges)
		{
			foreach (var ad in importedChanges)
			{
				if (!combinedChanges.ContainsKey(ad.Key))
				{
					combinedChanges.Add(ad.Key, ad.Value);
				}
			}
		}

	}
}
#endregion
#endregion
