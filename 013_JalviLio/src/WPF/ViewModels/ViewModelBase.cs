/*
 * Base view model that adds bindable Title and IsIdle; SetProperty raises PropertyChanged only
 * when the value really changes.
 */
using Prism.Mvvm;

namespace JalviLio.WPF.ViewModels
{
    public class ViewModelBase : BindableBase
    {
        private string title;
        public string Title { get { return title; } set { SetProperty(ref title, value); } }

        bool _isIdle;
        public bool IsIdle { get { return _isIdle; } set { SetProperty(ref _isIdle, value); } }
    }
}
