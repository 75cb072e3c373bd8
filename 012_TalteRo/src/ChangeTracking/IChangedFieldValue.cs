using System.Collections.Generic;
using System.Linq;

namespace TalteRo.ChangeTracking
{
    /// <summary>
    /// objects that can hold a record of a field that was changed separately from tasks and other items that track fields (like assignments, dependencies, etc)
    /// every object that can hold a changed field should keep these in a HashSet<int> or some other dictionary that is keyed by the field ID instead of the TrackingUID so that when we go to set the field we can work quickly.
    /// </summary>
    public interface IChangedFieldValue : IAcceptableTrackedChange, ITrackedChange
    {
        string CurrentValue { get; set; }
        /// <summary>
        /// Read-only, so whether the value differs is worked out by the implementer rather than
        /// stored.
        /// </summary>
        bool IsDifferent { get; }
        string OriginalValue { get; }
        int RecordedField { get; }
        int WriteToField { get; set; }

        /// <summary>
        /// Takes the display name of the field so the verbose message can name it.
        /// </summary>
        void SetVerboseChangeMessage(string fieldName);
    }
}
