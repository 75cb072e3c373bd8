/*
 * Base view model with a busy flag and a title; SetProperty raises change notification only when
 * the new value differs from the stored one.
 */
using Prism.Mvvm;

namespace CyraVik.Common.Forms.ViewModels
{
    public class CommonViewModelBase : BindableBase
    {
        private bool _isBusy;
        public bool IsBusy
        {
            get { return _isBusy; }
            set { SetProperty(ref _isBusy, value); }
        }

        private string _title;
        public string Title
        {
            get { return _title; }
            set { SetProperty(ref _title, value); }
        }
    }
}
