/*
 * Lets the user edit the text mapped to each of four risk distribution types and returns the
 * edited map. Opening with a "DistributionModeMap" dictionary fills one row per type from it, and
 * opening without one builds default rows. Accept turns the rows back into a dictionary keyed by
 * type and closes with OK. Cancel closes with Cancel and no parameters.
 */
using Prism.Commands;
using Prism.Services.Dialogs;
using CyraVik.Common.Forms.ViewModels;
using MibeTra.Models;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

using DMT = TalteRo.RiskAssessments.DistributionModeType;

namespace MibeTra.ViewModels.ScheduleRisk
{
    public class DistributionModeMapViewModel : CommonViewModelBase, IDialogAware
    {
        private ObservableCollection<DistributionModeMap> _distributionModeMaps = new ObservableCollection<DistributionModeMap>();
        public ObservableCollection<DistributionModeMap> DistributionModeMaps
        {
            get => _distributionModeMaps;
            set => SetProperty(ref _distributionModeMaps, value);
        }


        public DistributionModeMapViewModel()
        {
            Title = "Distribution Model Map";
        }

        private DelegateCommand _acceptCommand;
        public DelegateCommand AcceptCommand =>
            _acceptCommand ?? (_acceptCommand = new DelegateCommand(ExecuteAcceptCommand));

        /// <summary>
        /// The four rows carry distinct keys, so ToDictionary meets no duplicate. The caller
        /// receives a newly built dictionary rather than the one it passed in.
        /// </summary>
        private void ExecuteAcceptCommand()
        {
            IDialogResult result = new DialogResult(ButtonResult.OK);
            result.Parameters.Add("DistributionModeMap", DistributionModeMaps.ToDictionary(x => x.Key, x => x.Value));


            RequestClose?.Invoke(result);
        }

        private DelegateCommand _cancelCommand;
        public DelegateCommand CancelCommand =>
            _cancelCommand ?? (_cancelCommand = new DelegateCommand(ExecuteCancelCommand));

        private void ExecuteCancelCommand()
        {
            CloseWithCancelResult();
        }


        public event Action<IDialogResult> RequestClose;

        public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {

        }

        private void CloseWithCancelResult()
        {
            IDialogResult result = new DialogResult(ButtonResult.Cancel);
  
            RequestClose?.Invoke(result);
        }

        public void OnDialogOpened(IDialogParameters parameters)
        {

            // A supplied dictionary must hold all four keys, because a missing one makes its
            // indexer throw KeyNotFoundException. The rows are added to the existing collection in
            // a fixed order: Triangular, BetaPERT, Normal, Uniform.
            var dModeMap = parameters.GetValue<Dictionary<DMT, string>>("DistributionModeMap");

            if(dModeMap != null)
            {
                DistributionModeMaps.Add(new DistributionModeMap
                {
                    Key = DMT.Triangular,
                    Value = dModeMap[DMT.Triangular]
                });

                DistributionModeMaps.Add(new DistributionModeMap
                {
                    Key = DMT.BetaPERT,
                    Value = dModeMap[DMT.BetaPERT]
                });

                DistributionModeMaps.Add(new DistributionModeMap
                {
                    Key = DMT.Normal,
                    Value = dModeMap[DMT.Normal]
                });

                DistributionModeMaps.Add(new DistributionModeMap
                {
                    Key = DMT.Uniform,
                    Value = dModeMap[DMT.Uniform]
                });

                return;
            }

            InitializeDistributionModeMaps();
  
        }

        /// <summary>
        /// Replaces the collection through the property setter so the view is notified of the new
        /// instance. Each row comes from DistributionModeMap.Create for its type, in the same order
        /// as the dictionary path.
        /// </summary>
        private void InitializeDistributionModeMaps()
        {
            DistributionModeMaps = new ObservableCollection<DistributionModeMap>
            {
                DistributionModeMap.Create(DMT.Triangular),
                DistributionModeMap.Create(DMT.BetaPERT),
                DistributionModeMap.Create(DMT.Normal),
                DistributionModeMap.Create(DMT.Uniform)
            };
        }
    } 
}
