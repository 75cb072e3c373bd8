/*
 * Holds the private state of SanitizerFieldSelectorViewModel: an event aggregator, an
 * IScheduleSanitizer and two field-type values.
 */
using Microsoft.Office.Interop.MSProject;
using Prism.Events;
using TalteRo.Sanitization;
using MSProjectUtilities;

namespace MibeTra.ViewModels
{
    public partial class SanitizerFieldSelectorViewModel
    {
        private IEventAggregator _eventAggregator;
        /// <summary>
        /// One value uses the helper library's enum and the other MS Project's interop PjFieldType.
        /// </summary>
        private MSPFieldDataType _mspFieldType;
        private PjFieldType _pjFieldType;
        private IScheduleSanitizer _scheduleSanitizer;
    }
}
