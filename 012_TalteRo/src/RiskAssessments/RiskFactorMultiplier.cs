/*
 * Holds one risk factor's best and worst case duration multipliers as bindable strings so that
 * edits raise change notifications; the values stay text, like the defaults "0.5" and "1.1".
 */
using Prism.Mvvm;

namespace TalteRo.RiskAssessments
{
    public class RiskFactorMultiplier : BindableBase
    {
        private string _riskFactorId;
        private string _bestCaseMultiplier;
        private string _worstCaseMultiplier;

        public string RiskFactorID
        {
            get => _riskFactorId;
            set => SetProperty(ref _riskFactorId, value);
        }
        public string BestCaseMultiplier
        {
            get => _bestCaseMultiplier;
            set => SetProperty(ref _bestCaseMultiplier, value);
        }
        public string WorstCaseMultiplier
        {
            get => _worstCaseMultiplier;
            set => SetProperty(ref _worstCaseMultiplier, value);
        }
    }
}
