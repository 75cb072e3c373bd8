/*
 * Backs the date picker dialog that returns a date and can step through tasks in the Project view.
 * The opening parameters supply the shared settings, the starting date, which optional controls to
 * show, and whether OK closes the dialog or passes the result to a callback while the dialog stays
 * open. The move commands shift the Project cell selection up or down and reload SelectedDate from
 * the first selected task's configured field. SelectedDate changes made after construction pass
 * through a PropertyChanged handler that moves a midnight date to the hour of the project's
 * default finish time. The settings command opens the configuration dialog on the same settings
 * object and re-reads its free-form flag afterwards.
 */
using System;
using System.Linq.Expressions;
using System.Windows;

using Microsoft.Office.Interop.MSProject;

using MSProjectUtilities;
using MSProjectUtilities.Fields;

using Prism.Commands;
using Prism.Services.Dialogs;

using TalteRo.Statusing;
using MibeTra.Views;

namespace MibeTra.ViewModels
{
    public class BRASATECDatePickerViewModel : MSProjectViewModelBase, IDialogAware
    {
        private string _dateFormat;
        private DateTime? _selectedDate;
        private bool _showSettings;
        private bool _showMoveControls;
        private bool _highlightDateAndTimeComponents;
        /// <summary>
        /// When false, OK invokes _okayAction and the dialog stays open, so the user can keep
        /// moving between tasks and confirming dates.
        /// </summary>
        private bool _closeOnOKay;
        private Action<IDialogResult> _okayAction;
        private IDatePickerFormSettings _settings;

        public event Action<IDialogResult> RequestClose;

        public string DateFormat
        {
            get { return _dateFormat; }
            set
            {
                SetProperty(ref _dateFormat, value, nameof(DateFormat));
            }
        }

        public DateTime? SelectedDate
        {
            get { return _selectedDate; }
            set
            {
                SetProperty(ref _selectedDate, value, nameof(SelectedDate));
            }
        }

        public bool ShowSettings
        {
            get { return _showSettings; }
            set
            {
                SetProperty(ref _showSettings, value, nameof(ShowSettings));
            }
        }

        public bool ShowMoveControls
        {
            get { return _showMoveControls; }
            set
            {
                SetProperty(ref _showMoveControls, value, nameof(ShowMoveControls));
            }
        }

        public bool HighlightDateAndTimeComponents
        {
            get { return _highlightDateAndTimeComponents; }
            set
            {
                SetProperty(ref _highlightDateAndTimeComponents, value, nameof(HighlightDateAndTimeComponents));
            }
        }

        public BRASATECDatePickerViewModel(IMSPHelper mspHelper) : base(mspHelper)
        {
            Title = "Select a Date";
            // Set before the PropertyChanged handler is attached, so today's date stays at
            // midnight here.
            SelectedDate = DateTime.Today;
            SetDateFormat();

            // Prism re-queries the move commands' CanExecute whenever IsBusy changes, which
            // disables them while busy.
            MoveUpCommand.ObservesProperty(() => IsBusy);
            MoveDownCommand.ObservesProperty(() => IsBusy);

            PropertyChanged += BRASATECDatePickerViewModel_PropertyChanged;
        }

        /// <summary>
        /// Only a date whose hour is 0 is adjusted; any other hour counts as chosen and is left
        /// alone. Example: a midnight date with a default finish time of 17:00 gives tmp.Hour 17
        /// and timeDiff 17 - 0 = 17, so the date becomes 17:00 on the same day. Minutes of the
        /// default finish time are not carried over, and minutes already on the date are kept.
        /// </summary>
        private void BRASATECDatePickerViewModel_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if(e.PropertyName == "SelectedDate")
            {
                if (SelectedDate == null || SelectedDate.Value.Hour != 0) return;
                // The handler detaches itself around the assignment below so the nested
                // SelectedDate notification does not run it again. It is reattached right after.
                PropertyChanged -= BRASATECDatePickerViewModel_PropertyChanged;
                // The default finish time is converted to a string and parsed back so that its
                // hour can be read.
                DateTime tmp = DateTime.Parse(_mspHelper.Application.ActiveProject.DefaultFinishTime.ToString());
                int timeDiff = tmp.Hour - SelectedDate.Value.Hour;
                SelectedDate = SelectedDate.Value.AddHours(timeDiff);
                PropertyChanged += BRASATECDatePickerViewModel_PropertyChanged;
            }
        }

        private void SetDateFormat()
        {
            DateFormat = _mspHelper.Application.GetDateFormatString();
        }

        #region Delegate Commands
        #region OkCommand
        private DelegateCommand _okCommand;

        public DelegateCommand OkCommand
        {
            get { return _okCommand ?? (_okCommand = new DelegateCommand(ExecuteOkCommand, CanExecuteOkCommand)); }
        }

        private void ExecuteOkCommand()
        {
            // The result carries the date as it stands, including null.
            DateDialogResult result = new DateDialogResult(ButtonResult.OK, SelectedDate);
            if(_closeOnOKay)
                RequestClose(result);
            else
                _okayAction(result);
        }

        private bool CanExecuteOkCommand()
        {
            return true;
        }

        #endregion OkCommand
        #region CancelCommand
        private DelegateCommand _cancelCommand;

        public DelegateCommand CancelCommand
        {
            get { return _cancelCommand ?? (_cancelCommand = new DelegateCommand(ExecuteCancelCommand)); }
        }

        private void ExecuteCancelCommand()
        {
            // Cancel also carries the current date, so callers must check the button result and
            // not rely on the date alone.
            DateDialogResult result = new DateDialogResult(ButtonResult.Cancel, SelectedDate);
            RequestClose(result);
        }
        #endregion CancelCommand
        #region MoveUpCommand
        private DelegateCommand _moveUpCommand;

        public DelegateCommand MoveUpCommand
        {
            get { return _moveUpCommand ?? (_moveUpCommand = new DelegateCommand(ExecuteMoveUpCommand, CanExecuteMoveUpCommand)); }
        }

        private void ExecuteMoveUpCommand()
        {
            _mspHelper.Application.SelectCellUp();
            // After the Project selection moves, the picked date follows the newly selected task.
            SetSelectedDate();
        }

        private bool CanExecuteMoveUpCommand()
        {
            return !IsBusy;
        }

        #endregion MoveUpCommand
        #region MoveDownCommand
        private DelegateCommand _moveDownCommnad;

        public DelegateCommand MoveDownCommand
        {
            get { return _moveDownCommnad ?? (_moveDownCommnad = new DelegateCommand(ExecuteMoveDownCommand, CanExecuteMoveDownCommand)); }
        }

        private void ExecuteMoveDownCommand()
        {
            _mspHelper.Application.SelectCellDown();
            SetSelectedDate();
        }

        private bool CanExecuteMoveDownCommand()
        {
            return !IsBusy;
        }

        #endregion MoveDownCommand
        #endregion Delegate Commands
        #region Helper functions
        /// <summary>
        /// Reads from the first selected task; ActiveSelection.Tasks is indexed from 1. Nothing
        /// changes when the selection holds no tasks or the task has no date in the configured
        /// field. The assignment goes through SelectedDate, so a midnight value is shifted by the
        /// PropertyChanged handler like any other.
        /// </summary>
        private void SetSelectedDate()
        {
            if ((!_mspHelper.Application.ActiveSelectionHasTasks())) return;
            Task t = _mspHelper.Application.ActiveSelection.Tasks[1];
            // The 'as DateTime?' cast yields null if the field value is not a DateTime, which
            // clears SelectedDate.
            if (t.HasDate(_settings.InitialDateField)) SelectedDate = t.GetFieldValue(_settings.InitialDateField) as DateTime?;
        }
        #endregion
        #region DialogAware Methods
        public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {
        }

        /// <summary>
        /// Reads the opener's parameters by key: Settings, InitialDate, ShowSettings,
        /// ShowMoveControls, CloseOnOk and OkAction. Unlike the constructor's assignment, this
        /// InitialDate assignment runs the attached handler, so a midnight initial date is moved to
        /// the default finish hour.
        /// </summary>
        public void OnDialogOpened(IDialogParameters parameters)
        {
            _settings = parameters.GetValue<IDatePickerFormSettings>("Settings");
            SelectedDate = parameters.GetValue<DateTime>("InitialDate");
            ShowSettings = parameters.GetValue<bool>("ShowSettings");
            ShowMoveControls = parameters.GetValue<bool>("ShowMoveControls");
            _closeOnOKay = parameters.GetValue<bool>("CloseOnOk");
            _okayAction = parameters.GetValue<Action<IDialogResult>>("OkAction");

            // Date and time parts are highlighted exactly when free-form entry is off.
            if (_settings != null) HighlightDateAndTimeComponents = !_settings.EnableFreeFormDateEntry;
        }
        #endregion
        #region Configuration Methods
        #region OpenSettingsCommand
        private DelegateCommand _openSettingsCommand;

        public DelegateCommand OpenSettingsCommand
        {
            get { return _openSettingsCommand ?? (_openSettingsCommand = new DelegateCommand(ExecuteOpenSettingsCommand)); }
        }

        /// <summary>
        /// The configuration dialog receives this same settings instance, and its OK writes into
        /// it. The flag is re-read after the call returns so the highlight reflects any change.
        /// </summary>
        private void ExecuteOpenSettingsCommand()
        {
            DialogParameters dParams = new DialogParameters();
            dParams.Add("Settings", _settings);
            ViewHelper.ShowDialogWindowOffsetCenter("BRASATECDatePickerConfig", 0.2, dParams);
            if(_settings != null) HighlightDateAndTimeComponents = !_settings.EnableFreeFormDateEntry;
        }
        #endregion
        #endregion
    }
}
