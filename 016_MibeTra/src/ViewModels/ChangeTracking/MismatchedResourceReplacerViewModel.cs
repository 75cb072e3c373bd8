/*
 * Dialog view model that steps through resource mismatches one at a time and lets the user pick a
 * replacement resource or ignore each one. Changing CurrentMismatchedResource recomputes the
 * conflict message, the next-button text and both navigation flags, and hooks the new item's
 * change events so the next flag follows the user's choice. The replacements of every mismatch are
 * hooked as well, so selecting one deselects the others of the current mismatch. Next on the last
 * mismatch closes the dialog with OK, and OnDialogClosed removes the handlers.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using TalteRo.ChangeTracking.Importing;
using Prism.Commands;
using Prism.Mvvm;
using Prism.Services.Dialogs;


namespace MibeTra.ViewModels.ChangeTracking
{
    public class MismatchedResourceReplacerViewModel : CyraVik.Common.Forms.ViewModels.CommonViewModelBase, IDialogAware
        {
            private MismatchedResource _currentMismatchedResource;
            private string _currentConflictMessage;
            private bool _canGotoPreviousConflict;
            private bool _canGotoNextConflict;
            private string _nextConflictButtonText;

            ObservableCollection<MismatchedResource> _mismatchedResources = new ObservableCollection<MismatchedResource>();
            public ObservableCollection<MismatchedResource> MismatchedResources { get => _mismatchedResources; set => SetProperty(ref _mismatchedResources, value); }
            public MismatchedResource CurrentMismatchedResource { get => _currentMismatchedResource; set => SetProperty(ref _currentMismatchedResource, value); }
            public string CurrentConflictMessage { get => _currentConflictMessage; set => SetProperty(ref _currentConflictMessage, value); }
            public bool CanGotoPreviousConflict { get => _canGotoPreviousConflict; set => SetProperty(ref _canGotoPreviousConflict, value); }
            public bool CanGotoNextConflict { get => _canGotoNextConflict; set => SetProperty(ref _canGotoNextConflict, value); }
            public string NextConflictButtonText { get => _nextConflictButtonText; set => SetProperty(ref _nextConflictButtonText, value); }


            public MismatchedResourceReplacerViewModel()
            {
                Title = "Fix mismatched resources";
                // Self-subscription makes every change of CurrentMismatchedResource run the
                // refresh in the handler below.
                this.PropertyChanged += MismatchedResourceReplacerViewModel_PropertyChanged;
            }

            /// <summary>
            /// This is true while Mr_PropertyChanged clears the other replacements, so the change
            /// events those clears raise return early instead of re-entering.
            /// </summary>
            private bool _isModifyingPosibilities;
            private void MismatchedResourceReplacerViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
            {
                // An empty list never reaches this point: FirstOrDefault gives null, which equals
                // the initial value, so SetProperty raises no event. Removing the handler before
                // adding it keeps a single subscription when an item becomes current again after
                // going back.
                if (e.PropertyName == nameof(CurrentMismatchedResource))
                {
                    SetConflictMessage();
                    SetNextConflictButtonMessage();
                    SetCanGotoPreviousConflict();
                    SetCanGotoNextConflict();
                    (CurrentMismatchedResource as BindableBase).PropertyChanged -= CurrentMismatchedResource_PropertyChanged;
                    (CurrentMismatchedResource as BindableBase).PropertyChanged += CurrentMismatchedResource_PropertyChanged;
                }
            }

            private void CurrentMismatchedResource_PropertyChanged(object sender, PropertyChangedEventArgs e)
            {
                // A new replacement or a change of Ignore may allow or block moving on, so the
                // next flag is recomputed.
                if (e.PropertyName == nameof(CurrentMismatchedResource.SelectedReplacement) ||
                    e.PropertyName == nameof(CurrentMismatchedResource.Ignore))
                {
                    SetCanGotoNextConflict();
                }
            }

            private void SetCanGotoNextConflict()
            {
                // A mismatch with no replacement chosen and Ignore false keeps Next disabled;
                // choosing a replacement or setting Ignore to true enables it.
                if (CurrentMismatchedResource.SelectedReplacement != null || CurrentMismatchedResource.Ignore == true)
                {
                    CanGotoNextConflict = true;
                }
                else
                {
                    CanGotoNextConflict = false;
                }
            }

            private void SetCanGotoPreviousConflict()
            {
                // This is a reference comparison with the first item.
                if (CurrentMismatchedResource == MismatchedResources[0])
                {
                    CanGotoPreviousConflict = false;
                }
                else
                {
                    CanGotoPreviousConflict = true;
                }
            }

            private void SetNextConflictButtonMessage()
            {
                // On the last item the button reads Finish, matching the command, which closes the
                // dialog there instead of advancing. A one-item list is both first and last, so it
                // shows Finish and has no previous step.
                if (CurrentMismatchedResource == MismatchedResources[MismatchedResources.Count - 1])
                {
                    NextConflictButtonText = "Finish";
                }
                else
                {
                    NextConflictButtonText = "Next Conflict";
                }
            }

            private void SetConflictMessage()
            {

                // Each reason gets its own sentence built from the recorded tracking ID or name,
                // and the instruction paragraph is appended after it.
                switch (CurrentMismatchedResource.MismatchReason)
                {
                    case MismatchedResourceReason.NoResourceWithTheSameTrackingUID:
                        CurrentConflictMessage = $"No resources in this project had the Tracking Unique ID \"{CurrentMismatchedResource.RecordedResourceTrackingUID}\" but other resource(s) were found that have the same name \"{CurrentMismatchedResource.RecordedResourceName}\".";
                        break;
                    case MismatchedResourceReason.NoResourcesWithTheSameName:
                        CurrentConflictMessage = $"No resources in this project had the name \"{CurrentMismatchedResource.RecordedResourceName}\".";
                        break;
                    case MismatchedResourceReason.MultipleResourcesWithTheSameName:
                        CurrentConflictMessage = $"Multiple resources in this project have the same name \"{CurrentMismatchedResource.RecordedResourceName}\".";
                        break;
                }

                CurrentConflictMessage += "\n\nPlease select which resource should be used for changes involving this resource from the list below or choose to ignore all changes that involved this resource.";
            }


            #region Delegate Commands

            private DelegateCommand<string> _gotoConflictCommand;
            public DelegateCommand<string> GotoConflictCommand =>
                _gotoConflictCommand ?? (_gotoConflictCommand = new DelegateCommand<string>(ExecuteGotoConflictCommand));

            /// <summary>
            /// Any parameter other than "Next" moves back one item. For example, with three
            /// mismatches and the third current, "Next" closes the dialog with OK, while "Previous"
            /// makes the second current.
            /// </summary>
            void ExecuteGotoConflictCommand(string parameter)
            {
                int index = MismatchedResources.IndexOf(CurrentMismatchedResource);

                if (parameter == "Next")
                {
                    if (index != MismatchedResources.Count - 1)
                    {
                        CurrentMismatchedResource = MismatchedResources[index + 1];
                    }
                    else
                    {
                        // The OK result carries no parameters; the choices are recorded on the
                        // MismatchedResource objects taken from the passed sequence.
                        DialogResult r = new DialogResult(ButtonResult.OK);

                        RequestClose?.Invoke(r);
                    }
                }
                else
                {
                    CurrentMismatchedResource = MismatchedResources[index - 1];
                }
            }

            #endregion


            #region IDialogAware

            public event Action<IDialogResult> RequestClose;

            public bool CanCloseDialog()
            {
                return true;
            }

            public void OnDialogClosed()
            {
                // This detaches every handler that OnDialogOpened attached to the replacements,
                // plus the current item's handler.
                foreach (var mr in this.MismatchedResources)
                {
                    foreach (var p in mr.PossibleReplacements)
                    {
                        ((BindableBase)p).PropertyChanged -= Mr_PropertyChanged;
                    }
                }

                (CurrentMismatchedResource as BindableBase).PropertyChanged -= CurrentMismatchedResource_PropertyChanged;
            }

            public void OnDialogOpened(IDialogParameters parameters)
            {
                var mrs = parameters.GetValue<IEnumerable<MismatchedResource>>("MismatchedResources");
                MismatchedResources = new ObservableCollection<MismatchedResource>(mrs);
                // Setting the current item runs the property-change handler, which fills the
                // message and flags before the replacement handlers are attached.
                this.CurrentMismatchedResource = MismatchedResources.FirstOrDefault();

                foreach (var mr in this.MismatchedResources)
                {
                    // Every mismatch's replacements are hooked, not only the current one's, and
                    // the handler always works on the current mismatch's list.
                    foreach (var p in mr.PossibleReplacements)
                    {
                        ((BindableBase)p).PropertyChanged += Mr_PropertyChanged;
                    }
                }

                // These overwrite the flags the handler just computed, so Next starts disabled
                // even when the first mismatch already has a choice.
                CanGotoPreviousConflict = false;
                CanGotoNextConflict = false;
            }

            /// <summary>
            /// This makes the replacements of the current mismatch act like a single choice. For
            /// example, with replacements A, B and C and A selected, selecting B sets A and C to
            /// unselected, and the events those changes raise stop at the guard. Unselecting a
            /// replacement clears SelectedReplacement.
            /// </summary>
            private void Mr_PropertyChanged(object sender, PropertyChangedEventArgs e)
            {
                if (this._isModifyingPosibilities) return;
                if (e.PropertyName == nameof(ReplacementResource.IsSelected))
                {
                    this._isModifyingPosibilities = true;
                    ReplacementResource resource = sender as ReplacementResource;

                    if (resource.IsSelected)
                    {
                        foreach (var p in CurrentMismatchedResource.PossibleReplacements)
                        {
                            if (p != resource)
                                p.IsSelected = false;
                        }
                    }
                    else
                    {
                        CurrentMismatchedResource.SelectedReplacement = null;
                    }
                    // The guard is cleared once the loop ends, so later clicks are handled again.
                    this._isModifyingPosibilities = false;
                }
            }
            #endregion
        }
}
