/*
 * Bindable models that pair a named entry with a list of candidate strings. Each PossibilityInfo
 * holds one string and raises change notifications through SetProperty, and
 * CrossReferenceValuesModel groups them under Name.
 */
using Prism.Mvvm;
using System.Collections.ObjectModel;


namespace ElvaZa.IPMDAR.Models
{
    public class PossibilityInfo : BindableBase
    {
        private string _crossReferenceValue;

        public string CrossReferenceValue
        {
            get { return _crossReferenceValue; }
            set { SetProperty(ref _crossReferenceValue, value); }
        }

    }

    public class CrossReferenceValuesModel : BindableBase
    {
        private string _name;

        public string Name
        {
            get { return _name; }
            set { SetProperty(ref _name, value); }
        }

        private ObservableCollection<PossibilityInfo>  _possibilities = new ObservableCollection<PossibilityInfo>();

        public ObservableCollection<PossibilityInfo> Possibilities
        {
            get { return _possibilities; }
            set { SetProperty(ref _possibilities, value); }
        }

        /// <summary>
        /// Shows the model by its Name in bound lists and combo boxes; returns null while Name is
        /// unset.
        /// </summary>
        public override string ToString()
        {
            return this.Name;
        }
    }
}
