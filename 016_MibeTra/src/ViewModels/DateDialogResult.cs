/*
 * Dialog result that carries the button pressed and an optional chosen date.
 */
using MSProjectUtilities.Fields;
using Prism.Mvvm;
using Prism.Regions;
using Prism.Services.Dialogs;
using System;

namespace MibeTra.ViewModels
{
    public class DateDialogResult : IDialogResult
    {
        public DateDialogResult(ButtonResult result, DateTime? selectedDate)
        {
            SelectedDate = selectedDate;
            Result = result;
        }

        /// <summary>
        /// Each read returns a new, empty parameter set, so anything added to it is lost; callers
        /// read SelectedDate instead.
        /// </summary>
        public IDialogParameters Parameters { get { return new DialogParameters(); } }

        public ButtonResult Result { get; set; }
        public DateTime? SelectedDate { get; set; }
    }
}
