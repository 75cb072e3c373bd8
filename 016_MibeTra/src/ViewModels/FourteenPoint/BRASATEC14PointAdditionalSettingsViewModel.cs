/*
 * Dialog view model run by Prism's dialog service. OnDialogOpened fills Settings and ActiveTab,
 * and the two commands bound to the view then raise RequestClose with OK or Cancel. The aggregator
 * injected in the constructor carries the result out only on Save. Settings is set only in
 * OnDialogOpened or through its property, so that call has to come before Save.
 */
using System;
using Prism.Commands;
using Prism.Events;
using Prism.Services.Dialogs;
using CyraVik.Common.Forms.ViewModels;
using TalteRo.ScheduleHealth.DCMA;

namespace MibeTra.ViewModels.FourteenPoint
{
    /// <summary>
    /// Edits a copy of the 14-point settings on the tab asked for; Save hands the copy to the assessment
    /// pane through <see cref="PassUpdatedFourteenPointSettings"/>, Cancel drops it.
    /// </summary>
    public class BRASATEC14PointAdditionalSettingsViewModel : CommonViewModelBase, IDialogAware
    {
        private readonly IEventAggregator _ea;
        private IFourteenPointSettings _settings;
        private FourteenPointAssessementOptions_e _activeTab;
        /// <summary>
        /// Both commands are built on first access and then reused.
        /// </summary>
        private DelegateCommand _saveCommand, _cancelCommand;

        public BRASATEC14PointAdditionalSettingsViewModel(IEventAggregator ea)
        {
            _ea = ea;
            Title = "14 Point Assessment Settings";
        }

        public event Action<IDialogResult> RequestClose;

        public IFourteenPointSettings Settings { get => _settings; set => SetProperty(ref _settings, value); }

        public FourteenPointAssessementOptions_e ActiveTab { get => _activeTab; set => SetProperty(ref _activeTab, value); }

        /// <summary>
        /// Publish runs before RequestClose. The object published is the clone the dialog edited,
        /// and it is published even when no handler is attached to RequestClose.
        /// </summary>
        public DelegateCommand SaveCommand => _saveCommand ?? (_saveCommand = new DelegateCommand(() =>
        {
            _ea.GetEvent<PassUpdatedFourteenPointSettings>().Publish(Settings);
            RequestClose?.Invoke(new DialogResult(ButtonResult.OK));
        }));

        /// <summary>
        /// Nothing is published on Cancel, so edits to the clone go nowhere.
        /// </summary>
        public DelegateCommand CancelCommand => _cancelCommand ?? (_cancelCommand = new DelegateCommand(() => RequestClose?.Invoke(new DialogResult(ButtonResult.Cancel))));

        /// <summary>
        /// The dialog never blocks its own closing.
        /// </summary>
        public bool CanCloseDialog() => true;

        public void OnDialogClosed() { }

        public void OnDialogOpened(IDialogParameters parameters)
        {
            // Clone returns object, hence the cast. The dialog edits only this copy, never the
            // instance passed in.
            Settings = (IFourteenPointSettings)parameters.GetValue<IFourteenPointSettings>("Settings").Clone();
            // The tab is read as a nullable enum, so a null value falls back to
            // FourteenPointAudits.
            ActiveTab = parameters.GetValue<FourteenPointAssessementOptions_e?>("ActiveTab") ?? FourteenPointAssessementOptions_e.FourteenPointAudits;
        }
    }
}
