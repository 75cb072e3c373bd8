using ElvaZa.IPMDAR.Enums;
using ElvaZa.IPMDAR.Settings;
using CyraVik.Common.TextServices;
using System;
using System.ComponentModel;
using Prism.Commands;
using System.Globalization;

namespace ElvaZa.IPMDAR.ViewModels
{
    /// <inheritdoc cref="IPMDARViewModelBase" />
    /// <summary>
    /// Dataset Metadata view-model class
    /// </summary>
    public class DatasetMetadataViewModel : IPMDARViewModelBase
    {
        /// <summary>
        /// The _date format
        /// </summary>
        private string _dateFormat;

        /// <summary>
        /// The _evms accepted yes
        /// </summary>
        private bool _evmsAcceptedYes;

        /// <summary>
        /// The _evms accepted no
        /// </summary>
        private bool _evmsAcceptedNo;

        /// <summary>
        /// The _selected country
        /// </summary>
        private WorldCountries_e? _selectedCountry;

        /// <summary>
        /// The _evm s acceptance date
        /// </summary>
        private DateTime _eVMSAcceptanceDate;

        /// <summary>
        /// Gets the date format.
        /// </summary>
        /// <value>
        /// The date format.
        /// </value>
        public string DateFormat
        {
            // The pattern comes from the current culture's short date pattern, so a date shown
            // with it reads differently on machines with different regional settings.
            get => _dateFormat;
            set => SetProperty(ref _dateFormat, value);
        }

        /// <summary>
        /// Gets or sets the evms accepted yes.
        /// </summary>
        /// <value>
        /// The evms accepted yes.
        /// </value>
        public bool EVMSAcceptedYes
        {
            get => _evmsAcceptedYes;
            set => SetProperty(ref _evmsAcceptedYes, value);
        }

        /// <summary>
        /// Gets or sets the evms accepted no.
        /// </summary>
        /// <value>
        /// The evms accepted no.
        /// </value>
        public bool EVMSAcceptedNo
        {
            get => _evmsAcceptedNo;
            set => SetProperty(ref _evmsAcceptedNo, value);
        }

        /// <summary>
        /// Gets or sets the selected country.
        /// </summary>
        /// <value>
        /// The selected country.
        /// </value>
        public WorldCountries_e? SelectedCountry
        {
            get => _selectedCountry;
            set => SetProperty(ref  _selectedCountry, value);
        }
        
        /// <summary>
        /// Gets or sets the evm s acceptance date.
        /// </summary>
        /// <value>
        /// The evm s acceptance date.
        /// </value>
        public DateTime EVMSAcceptanceDate
        {
            get => _eVMSAcceptanceDate;
            set => SetProperty(ref _eVMSAcceptanceDate, value);
        }

        /// <inheritdoc cref="IPMDARViewModelBase" />
        /// <summary>
        /// Initializes a new instance of the <see cref="DatasetMetadataViewModel" /> class.
        /// </summary>
        /// <param name="settings">The <see cref="I_IPMDAR_Settings" /> Instance.</param>
        public DatasetMetadataViewModel(I_IPMDAR_Settings settings) : base(settings)
        {
            // This title is the caption of the screen this view-model backs.
            Title = "Contract Information";
            DateFormat = GetDateFormat();

            // The handler is attached before SetEVMSAcceptedInfo runs. That method detaches and
            // reattaches it itself, so copying the stored values in here does not write them
            // straight back to the settings.
            PropertyChanged += DatasetMetadataViewModel_PropertyChanged;
            // Replacing the whole DatasetMetadata object raises this event, and the view-model
            // then reloads its acceptance and country state from the new object.
            Settings.PropertyChanged += Settings_PropertyChanged;
            // This subscription is bound to the DatasetMetadata instance that exists now. If the
            // Settings object replaces that instance, this handler stays attached to the old one.
            Settings.DatasetMetadata.PropertyChanged += DatasetMetadata_PropertyChanged;

            SetEVMSAcceptedInfo();
            SetSelectedCountry();
        }
        #region Property Changed Events
        /// <summary>
        /// Handles the PropertyChanged event of the DatasetMetadata settings.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="eventArgs">The <see cref="PropertyChangedEventArgs"/> instance containing the event data.</param>
        private void DatasetMetadata_PropertyChanged(object sender, PropertyChangedEventArgs eventArgs)
        {
            // Only these two settings have a view-model counterpart. Changes to any other metadata
            // property are ignored here.
            if (eventArgs.PropertyName == "EVMSAccepted") SetEVMSAcceptedInfo();
            if (eventArgs.PropertyName == "ContractorAddress_Country") SetSelectedCountry();
        }

        /// <summary>
        /// Handles the PropertyChanged event of the Settings control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="eventArgs">The <see cref="PropertyChangedEventArgs"/> instance containing the event data.</param>
        private void Settings_PropertyChanged(object sender, PropertyChangedEventArgs eventArgs)
        {
            // Both refreshes run for the same event, acceptance first and country second.
            if (eventArgs.PropertyName == "DatasetMetadata") SetEVMSAcceptedInfo();
            if (eventArgs.PropertyName == "DatasetMetadata") SetSelectedCountry();

        }

        /// <summary>
        /// Handles the PropertyChanged event of this view-model.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="eventArgs">The <see cref="PropertyChangedEventArgs"/> instance containing the event data.</param>
        private void DatasetMetadataViewModel_PropertyChanged(object sender, PropertyChangedEventArgs eventArgs)
        {
            // The handler is detached while the settings are written, so the write does not call
            // DatasetMetadata_PropertyChanged. Without this, every write would reload the
            // view-model and fire this handler again in a loop. The handler is reattached at the
            // end of the method.
            Settings.DatasetMetadata.PropertyChanged -= DatasetMetadata_PropertyChanged;
            // The Yes and No options both drive the single nullable EVMSAccepted setting. Checking
            // Yes stores true, and checking No stores false.
            if (eventArgs.PropertyName == "EVMSAcceptedYes")
                Settings.DatasetMetadata.EVMSAccepted = EVMSAcceptedYes;
            // The value is inverted so that checking No stores false and clearing No stores true.
            if (eventArgs.PropertyName == "EVMSAcceptedNo")
                Settings.DatasetMetadata.EVMSAccepted = !EVMSAcceptedNo;
            if (eventArgs.PropertyName == "EVMSAcceptanceDate")
                Settings.DatasetMetadata.EVMSAcceptanceDate = EVMSAcceptanceDate;
            if (eventArgs.PropertyName == "SelectedCountry")
            {
                // When no country is selected, the stored country is null, not an empty string.
                if (!SelectedCountry.HasValue)
                {
                    Settings.DatasetMetadata.ContractorAddress_Country = null;
                }
                else
                {
                    // The country is stored by its description text, not by its enum value.
                    // SetSelectedCountry depends on that same text to map it back.
                    Settings.DatasetMetadata.ContractorAddress_Country = SelectedCountry.DescriptionAttr();
                }
            }
          


            // This reattaches the handler detached at the start. Every path through the method
            // must reach this line, or later settings changes stop reaching the view-model.
            Settings.DatasetMetadata.PropertyChanged += DatasetMetadata_PropertyChanged;
        }

        /// <summary>
        /// Sets the selected country.
        /// </summary>
        private void SetSelectedCountry()
        {
           // The selection is cleared first, so a stored country that matches no enum description
           // leaves the view with no selection. A null stored value gives the same result.
           PropertyChanged -= DatasetMetadataViewModel_PropertyChanged;
           SelectedCountry = null;
            foreach (WorldCountries_e wc in Enum.GetValues(typeof(WorldCountries_e)))
            {
                // The comparison is an exact, case-sensitive string match against each value's
                // description. The first enum value that matches wins.
                if (wc.DescriptionAttr() == Settings.DatasetMetadata.ContractorAddress_Country)
                {
                    SelectedCountry = wc;
                    break;
                }
            }
            PropertyChanged += DatasetMetadataViewModel_PropertyChanged;
        }

        /// <summary>
        /// Sets the evms accepted information.
        /// </summary>
        private void SetEVMSAcceptedInfo()
        {
            // The handler is detached so that copying the stored values into the Yes, No and date
            // properties does not write them back to the settings.
            PropertyChanged -= DatasetMetadataViewModel_PropertyChanged;
            // The stored value has three states. True sets Yes, false sets No, and null clears
            // both, so neither option shows as chosen.
            if (Settings.DatasetMetadata.EVMSAccepted.HasValue)
            {
                EVMSAcceptedYes = Settings.DatasetMetadata.EVMSAccepted.Value;
                EVMSAcceptedNo = (!Settings.DatasetMetadata.EVMSAccepted.Value);

            }
            else
            {
                EVMSAcceptedYes = false;
                EVMSAcceptedNo = false;
            }

            if (Settings.DatasetMetadata.EVMSAcceptanceDate.HasValue)
            {
                EVMSAcceptanceDate = Settings.DatasetMetadata.EVMSAcceptanceDate.Value;
            }
            else
            {
                // With no stored date, the picker shows today. Because the handler is detached
                // here, today is not saved until the user changes the date.
                EVMSAcceptanceDate = DateTime.Today;
            }
            PropertyChanged += DatasetMetadataViewModel_PropertyChanged;
        }

        /// <summary>
        /// Gets the date format.
        /// </summary>
        /// <returns>System.String.</returns>
        private string GetDateFormat()
        {
            // The empty-string fallback keeps DateFormat from ever being null.
            return CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern ?? "";
        }
        #endregion
        #region Commands
        /// <summary>
        /// The reset selection to null command
        /// </summary>
        private DelegateCommand<string> _resetSelectionToNullCommand;

        /// <summary>
        /// Gets the reset selection to null command.
        /// </summary>
        /// <value>
        /// The reset selection to null command.
        /// </value>
        public DelegateCommand<string> ResetSelectionToNullCommand =>
            _resetSelectionToNullCommand ?? (_resetSelectionToNullCommand =
                new DelegateCommand<string>(ExecuteResetSelectionToNullCommand, CanExecuteResetSelectionToNullCommand));

        /// <summary>
        /// Executes the reset selection to null command.
        /// </summary>
        /// <param name="parameter">The name of the object that called this method</param>
        private void ExecuteResetSelectionToNullCommand(string parameter)
        {
            // The parameter is the name of the control that asked for the reset. A name not listed
            // here does nothing.
            if (parameter == "cboContractorIDCode")
                Settings.DatasetMetadata.ContractorIDCodeTypeID = null;
            if (parameter == "cboContractorCountry")
                SelectedCountry = null;
        }

        /// <summary>
        /// Determines whether this instance can execute the reset selection to null command.
        /// </summary>
        /// <param name="parameter">The parameter.</param>
        /// <returns><c>true</c> if this instance can execute the reset selection to null command; otherwise, <c>false</c>.</returns>
        private bool CanExecuteResetSelectionToNullCommand(string parameter)
        {
            // The reset is always available, whatever the parameter is.
            return true;
        }
        #endregion
    }
}
