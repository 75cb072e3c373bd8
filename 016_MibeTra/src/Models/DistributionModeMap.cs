/*
 * Pairs a distribution mode with a bindable text. Create starts the text as the enum member's
 * name, and a later change to Value raises PropertyChanged while Key does not.
 */
using TalteRo.RiskAssessments;
using Prism.Mvvm;

namespace MibeTra.Models
{
    public class DistributionModeMap : BindableBase
    {
        private string _value;

        public DistributionModeType Key { get; set; }

        public string Value
        {
            get { return _value; }
            set { SetProperty(ref _value, value); }
        }

        public static DistributionModeMap Create(DistributionModeType key)
        {
            return new DistributionModeMap
            {
                Key = key,
                Value = key.ToString()
            };
        }

    }
}
