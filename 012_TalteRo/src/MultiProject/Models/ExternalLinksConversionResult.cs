/*
 * Collects two lists of log entries, one for created handoff milestones and one for converted
 * external links, for the dependency converter to fill and return.
 */
using System.Collections.Generic;

namespace TalteRo.MultiProject.Models
{
    public class ExternalLinksConversionResult
    {
        public List<CreatedHandoffMilestoneLog> CreatedHandoffMilestones { get; private set; }

        public List<ConvertedExternalLinkLog> ConvertedExternalLinks { get; private set; }

        public ExternalLinksConversionResult()
        {
            // Both lists start empty and their setters are private, so callers can add entries but
            // cannot replace the lists.
            CreatedHandoffMilestones = new List<CreatedHandoffMilestoneLog>();
            ConvertedExternalLinks = new List<ConvertedExternalLinkLog>();
        }
    }
}
