/*
 * Lets the user edit the watchlist tool's default settings in a Prism dialog. The constructor
 * builds the list of date fields from the tool's settings and edits the object returned by
 * `Settings.Clone()` rather than `_watchlister.Settings` itself. It then selects the field whose
 * constant matches the default initial date field, and only after that attaches the property
 * handler that writes each later selection into `Settings`. When the active project changes, the
 * list is rebuilt and the same field is re-picked with that handler detached. Save closes the
 * dialog and passes the edited settings under "NewSettings"; Cancel closes it with a null result.
 */
using System;

using System.ComponentModel;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using Prism.Services;

using Prism.Mvvm;
using System.Windows.Controls;
using System.ComponentModel.DataAnnotations;
using TalteRo.Statusing.Watchlist;
using MSProjectUtilities.Fields;
using Prism.Events;
using MSProjectUtilities;
using Prism.Commands;
using Prism.Services.Dialogs;
using Prism.Regions;
using TalteRo;

namespace MibeTra.ViewModels
{
    public partial class BRASATECWatchlistSettingsViewModel : MSProjectViewModelBase, IDialogAware
    {
        public event Action<IDialogResult> RequestClose;

        public WatchlistSettings Settings
        {
            get => _Settings;
            set => SetProperty(ref _Settings, value);
        }

        public ObservableCollection<IMSPField> SelectableDateFields
        {
            get => _selectableDateFields;
            set => SetProperty(ref _selectableDateFields, value);
        }
        public IMSPField SelectedInitialDateField
        {
            get => _selectedInitialDateField;
            set => SetProperty(ref _selectedInitialDateField, value);
        }

        public BRASATECWatchlistSettingsViewModel(IMSPHelper mspHelper, IWatchlistTool watchlister, IEventAggregator ea) : base(mspHelper)
        {
            Title = "BRASATEC Watchlist Default Settings";

            _watchlister = watchlister;
            _eventAggregator = ea;

            PopulateSelectableDateFields();

            Settings = _watchlister.Settings.Clone();
            // Yields null when no field in the list has the stored constant. The handler is not
            // attached yet, so this first selection does not write back into `Settings`.
            SelectedInitialDateField = SelectableDateFields.Where(f => f.FieldConstant == Settings.DefaultInitialDateField).FirstOrDefault();

            _eventAggregator.GetEvent<ActiveProjectChanged>().Subscribe(OnActiveProjectChanged);
            // Attached last, so only selections made after construction update `Settings`.
            this.PropertyChanged += BRASATECWatchlistSettingsViewModel_PropertyChanged;
        }

        private void OnActiveProjectChanged()
        {
            PopulateSelectableDateFields();
        }

        private void BRASATECWatchlistSettingsViewModel_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(SelectedInitialDateField))
            {
                // Only the field's constant is stored in the settings, not the field object.
                Settings.DefaultInitialDateField = SelectedInitialDateField.FieldConstant;
            }
        }
        private void PopulateSelectableDateFields()
        {
            var ldf = new List<IMSPField>();
            ldf = _watchlister.Settings.GetSelectableDateFields();

            // The old selected instance may not be in the new collection, so it is re-picked below
            // by constant.
            this.SelectableDateFields = new ObservableCollection<IMSPField>(ldf);

            // With no current selection there is nothing to re-pick.
            if (SelectedInitialDateField != null)
            {
                // Detached so that re-picking the existing choice is not treated as a new
                // selection.
                this.PropertyChanged -= BRASATECWatchlistSettingsViewModel_PropertyChanged;
                // If the new list has no field with the same constant, the selection becomes null.
                SelectedInitialDateField = SelectableDateFields.Where(f => f.FieldConstant == SelectedInitialDateField.FieldConstant).FirstOrDefault();
                this.PropertyChanged += BRASATECWatchlistSettingsViewModel_PropertyChanged;
            }
        }

        /// <summary>
        /// The dialog may always be closed.
        /// </summary>
        public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {
        }

        public DelegateCommand SaveSettingsCommand
        {
            get
            {
                // Created on first access and reused after that.
                return _saveSettingsCommand ?? (_saveSettingsCommand = new DelegateCommand(ExecuteSaveSettingsCommand));
            }
        }

        void ExecuteSaveSettingsCommand()
        {
            IDialogResult dr = new DialogResult();
            // The receiver of the dialog result must read the settings under this same key.
            dr.Parameters.Add(@"NewSettings", Settings);
            RequestClose(dr);
        }
        public DelegateCommand CancelCommand
        {
            get
            {
                return _cancelCommand ?? (_cancelCommand = new DelegateCommand(ExecuteCancelCommand));
            }
        }

        void ExecuteCancelCommand()
        {
            // Cancel passes a null result, so no settings are returned.
            RequestClose?.Invoke(null);
        }

        public void OnDialogOpened(IDialogParameters parameters)
        {
        }
    }
}
