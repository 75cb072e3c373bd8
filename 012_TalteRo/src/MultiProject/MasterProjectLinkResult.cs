/*
 * Result of a linking pass: found links plus missing givers and receivers, each list created empty
 * so callers can append without null checks.
 */
using System.Collections.Generic;

namespace TalteRo.MultiProject
{
    public class MasterProjectLinkResult
    {
        public List<FoundLinkLog> FoundLinks { get; set; }
        public List<MissingLinkLog> MissingGivers { get; set; }
        public List<MissingLinkLog> MissingReceivers { get; set; }

        public MasterProjectLinkResult()
        {
            FoundLinks = new List<FoundLinkLog>();
            MissingGivers = new List<MissingLinkLog>();
            MissingReceivers = new List<MissingLinkLog>();
        }
    }
}
