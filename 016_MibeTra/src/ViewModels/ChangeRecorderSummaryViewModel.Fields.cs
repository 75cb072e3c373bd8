/*
 * Holds the event aggregator, a progress keeper and a list of saved fields.
 */
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Prism.Events;
using CyraVik.Common.ProgressIndication;
using System.Collections.Generic;
using Microsoft.Office.Interop.MSProject;

namespace MibeTra.ViewModels
{
    public partial class ChangeRecorderSummaryViewModel
    {
        private IEventAggregator _ea;
        private IProgressKeeper _pk;
        private List<IMSPField> _savedFields;
    }
}
