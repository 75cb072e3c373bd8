/*
 * Holds the text of a change description for a Prism dialog. The constructor sets the window
 * title. ChangeDescription stores the text through SetProperty so a bound view can follow it. The
 * IDialogAware members take no parameters on open and do no work on close.
 */
using Microsoft.WindowsAPICodePack.Dialogs;
using MSProjectUtilities;
using Prism.Commands;
using Prism.Services.Dialogs;
using MibeTra.Models;
using CyraVik.Common.ProgressIndication;
using CyraVik.Common.Forms.ViewModels;
using System;

namespace MibeTra.ViewModels.ChangeTracking
{
    /// <summary>
    /// Viewmodel for the ChangeDescriptionPopup view
    /// </summary>
    public class ChangeDescriptionViewModel : CommonViewModelBase, IDialogAware
    {
        #region Constructor

        public ChangeDescriptionViewModel()
        {
            Title = "Change Description";
        }
        #endregion
        #region Events
        public event Action<IDialogResult> RequestClose;

        #endregion

        #region Properties

        private string _changeDescription;
        public string ChangeDescription
        {
            get => _changeDescription;
            set
            {
                SetProperty(ref _changeDescription, value);
            }
        }
        #endregion
        #region Methods

        /// <summary>
        /// Returning true lets the dialog close whenever it is asked to, whether or not any
        /// description text was entered.
        /// </summary>
        public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {
        }

        public void OnDialogOpened(IDialogParameters parameters)
        {
        }
        #endregion
    }
}
