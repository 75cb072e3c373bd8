/*
 * Pairs a summary code with its task and holds the date range summarized for one code. The
 * EpplusTableColumn attributes set each column's Excel header and order.
 */
using OfficeOpenXml.Attributes;
using System;
using System.Threading.Tasks;

namespace TalteRo.MultiProject
{
    public class SummarizationTask
    {
        public string Code { get; set; }
        public Microsoft.Office.Interop.MSProject.Task Task { get; set; }
    }

    public class SummarizationDates
    {
        [EpplusTableColumn(Header = "Summary Code", Order = 1)]
        public string Code { get; set; }

        [EpplusTableColumn(Header = "Min Custom Start", Order = 2)]
        public DateTime? MinCustomStart { get; set; }
        [EpplusTableColumn(Header = "Max Custom Finish", Order = 3)]
        public DateTime? MaxCustomFinish { get; set; }

        [EpplusTableColumn(Header = "Min Actual Start", Order = 4)]
        public DateTime? MinActualStart { get; set; }
        [EpplusTableColumn(Header = "Max Actual Finish", Order = 5)]
        public DateTime? MaxActualFinish { get; set; }

        [EpplusTableColumn(Header = "Min Baseline Start", Order = 6)]
        public DateTime? MinBaselineStart { get; set; }
        [EpplusTableColumn(Header = "Max Baseline Finish", Order = 7)]
        public DateTime? MaxBaselineFinish { get; set; }

        public SummarizationDates()
        {
            // Each minimum starts at DateTime.MaxValue and each maximum at DateTime.MinValue, so
            // any real date fed into a min or max comparison replaces it. For example, a first
            // start of 3 Jan is below MaxValue and becomes the minimum. A bound that is never
            // updated keeps its sentinel, not null.
            MinCustomStart = DateTime.MaxValue;
            MaxCustomFinish = DateTime.MinValue;
            MinActualStart = DateTime.MaxValue;
            MaxActualFinish = DateTime.MinValue;
            MinBaselineStart = DateTime.MaxValue;
            MaxBaselineFinish = DateTime.MinValue;
        }
    }
}
