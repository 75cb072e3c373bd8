/*
 * Gathers a hammock sync's output. The constructor starts both lists empty, so callers can add to
 * them without null checks.
 */
using System.Collections.Generic;

namespace TalteRo.MultiProject
{
    public class HammockSyncResult
    {
        public List<HammockLog> HammocksMade { get; set; }
        public List<SummarizationDates> HammockDates { get; set; }

        public HammockSyncResult()
        {
            HammocksMade = new List<HammockLog>();
            HammockDates = new List<SummarizationDates>();
        }
    }
}
