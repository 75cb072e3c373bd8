/*
 * Holds a threshold and an evaluation condition as properties that notify bound views when
 * changed.
 */
using Prism.Mvvm;

namespace TalteRo.ScheduleHealth.General
{
    public class ScheduleAuditTarget : BindableBase
    {
        private double threshold;

        public double Threshold
        {
            get { return threshold; }
            // SetProperty raises PropertyChanged only when the value differs.
            set { SetProperty(ref threshold, value); }
        }

        private EvaluationCondition condition;

        public EvaluationCondition Condition
        {
            get { return condition; }
            set { SetProperty(ref condition, value); }
        }


    }
}
