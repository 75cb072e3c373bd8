/*
 * Backs a progress dialog that closes itself on request. Either a CloseFloatingProgressBarEvent
 * from the event aggregator or a change to ShouldClose raises RequestClose with a null result.
 */
using Prism.Events;
using Prism.Services.Dialogs;
using CyraVik.Common.Forms.Events;
using System;

namespace CyraVik.Common.Forms.ViewModels
{
    public class FloatingProgressBarViewModel : CommonViewModelBase, IDialogAware
    {
        private readonly IEventAggregator _ea;
        private bool _shouldClose;

        public FloatingProgressBarViewModel(IEventAggregator ea)
        {
            this.Title = "Progress";
            this.ShouldClose = false;

            _ea = ea;
            _ea.GetEvent<CloseFloatingProgressBarEvent>().Subscribe(OnCloseFloatingProgressBarCalled);
            this.PropertyChanged += FloatingProgressBarViewModel_PropertyChanged;
        }

        private void OnCloseFloatingProgressBarCalled()
        {
            RequestClose?.Invoke(null);
        }

        /// <summary>
        /// Any change of ShouldClose, to true or back to false, closes the dialog. The constructor
        /// sets it before attaching this handler, so that assignment does not.
        /// </summary>
        private void FloatingProgressBarViewModel_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(this.ShouldClose))
            {
                RequestClose?.Invoke(null);
            }
        }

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

        public event Action<IDialogResult> RequestClose;

        public bool ShouldClose
        {
            get { return _shouldClose; }
            set { SetProperty(ref _shouldClose, value); }
        }
    }
}
