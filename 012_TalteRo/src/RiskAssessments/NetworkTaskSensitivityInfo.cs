/*
 * Records how far one network task moves a focus event: risk and opportunity in minutes, the
 * event's finish when the task sits at its best or worst case duration, and labels and numbers
 * derived from the project's default duration unit. SetDurationLabels must run after RiskMinutes
 * and OpportunityMinutes are set, because the labels, RiskDays and OpportunityDays are computed
 * only there and do not refresh on their own. The minute and date properties raise change
 * notifications; those derived values do not.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Prism.Mvvm;
using System;
using System.Text.RegularExpressions;

namespace TalteRo.RiskAssessments
{
    public class NetworkTaskSensitivityInfo : BindableBase
    {
        private string _name;
        private int _riskMinutes;
        private int _opportunityMinutes;
        private DateTime _keyEventFinishWhenOnBestCaseDuration;
        private DateTime _keyEventFinishWhenOnWorstCaseDuration;


        public KeyEventActivity KeyEvent { get; }
        public ScheduleRiskNetworkTask NetworkTask { get; }

        public string Name
        {
            get => _name;
            set => SetProperty(ref _name, value);
        }
        /// <summary>
        /// The duration unit is minutes.
        /// </summary>
        public int RiskMinutes
        {
            get => _riskMinutes;
            set => SetProperty(ref _riskMinutes, value);
        }
        public string RiskLabel { get; private set; }
        public double RiskDays { get; private set; }

        /// <summary>
        /// The duration unit is minutes.
        /// </summary>
        public int OpportunityMinutes
        {
            get => _opportunityMinutes;
            set => SetProperty(ref _opportunityMinutes, value);
        }
        public string OpportunityLabel { get; private set; }
        public double OpportunityDays { get; private set; }


        /// <summary>
        /// The duration unit is minutes.
        /// </summary>
        public int TotalSensitivity => RiskMinutes + OpportunityMinutes;
        public double TotalSensitivityDays => RiskDays + OpportunityDays;
        public string TotalSensitivityLabel { get; private set; }

        public DateTime KeyEventFinishWhenOnBestCaseDuration
        {
            get => _keyEventFinishWhenOnBestCaseDuration;
            set => SetProperty(ref _keyEventFinishWhenOnBestCaseDuration, value);
        }
        public string KeyEventFinishWhenOnBestCaseDurationLabel
        {
            // Short date in the current culture; an unset date shows the date of
            // DateTime.MinValue.
            get => GetDateLabel(KeyEventFinishWhenOnBestCaseDuration);
        }

        public DateTime KeyEventFinishWhenOnWorstCaseDuration
        {
            get => _keyEventFinishWhenOnWorstCaseDuration;
            set => SetProperty(ref _keyEventFinishWhenOnWorstCaseDuration, value);
        }
        public string KeyEventFinishWhenOnWorstCaseDurationLabel
        {
            get => GetDateLabel(KeyEventFinishWhenOnWorstCaseDuration);
        }

        public void SetDurationLabels(Project prj)
        {
            // Each value is converted in the project's default duration unit, so RiskDays counts
            // days only when that default is days.
            RiskLabel = MSPDurationUtilities.ConvertDurationMinutesToDurationString(RiskMinutes, MSPDurationUtilities.GetDurationFormatUnitFromPjUnit(prj.DefaultDurationUnits), prj);
            RiskDays = GetNumericValueFromLabel(RiskLabel);
            OpportunityLabel = MSPDurationUtilities.ConvertDurationMinutesToDurationString(OpportunityMinutes, MSPDurationUtilities.GetDurationFormatUnitFromPjUnit(prj.DefaultDurationUnits), prj);
            OpportunityDays = GetNumericValueFromLabel(OpportunityLabel);
            // The total gets no parsed number here; TotalSensitivityDays sums RiskDays and
            // OpportunityDays instead.
            TotalSensitivityLabel = MSPDurationUtilities.ConvertDurationMinutesToDurationString(TotalSensitivity, MSPDurationUtilities.GetDurationFormatUnitFromPjUnit(prj.DefaultDurationUnits), prj);
        }

        private string GetDateLabel(DateTime dt)
        {
            return dt.ToShortDateString();
        }

        private double GetNumericValueFromLabel(string label)
        {
            

            // Captures an optional leading minus sign and digits with an optional dot or comma
            // fraction, ignoring the unit text after them; for "2.5 days" the group is "2.5".
            Match match = Regex.Match(label, @"^\s*(-?\d+(?:[.,]\d+)?)\s*(.*)$");
            if (match.Success)
            {
                string numberPart = match.Groups[1].Value;

                // Parses with the current culture, which also produced the label's decimal separator.
                return Double.Parse(numberPart);
            }

            // A label without a leading number, such as an empty string, yields 0 rather than an
            // error.
            return 0;
        }

        public NetworkTaskSensitivityInfo(KeyEventActivity ke, ScheduleRiskNetworkTask nt)
        {
            KeyEvent = ke;
            NetworkTask = nt;
        }
    }
}
