using System.ComponentModel;

namespace CyraVik.WaitIndicator
{
    /// <summary>
    /// Base of the indicator's view models: raises PropertyChanged for the named property.
    /// </summary>
    public class vmBase : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
