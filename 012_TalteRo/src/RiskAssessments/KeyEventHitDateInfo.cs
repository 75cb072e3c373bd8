/*
 * Holds one row of a focus event's finish-date distribution: a date, its hit count, its share of
 * iterations and the running total, with display strings for each.
 */
using System;

namespace TalteRo.RiskAssessments
{
    public class KeyEventHitDateInfo
    {
        public DateTime HitDate { get; set; }
        public string HitDateString => HitDate.ToShortDateString();
        public int Occurances { get; set; }
        public double OccurancePercentage { get; set; }
        public string OccurancePercentageString => OccurancePercentage.ToString("P2");
        public double CumulativePercentage { get; set; }
        public string CumulativePercentageString => CumulativePercentage.ToString("P2");
    }
}
