using System.Collections.Generic;
using System.Linq;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using ElvaZa.IPMDAR.Settings;

namespace ElvaZa.IPMDAR.ViewModels
{
    /// <summary>
    /// Base for the pages that cross reference each exported data item to a Project field chosen from a list of options.
    /// </summary>
    public abstract class CrossReferencerBase : ExportableFieldSelectorViewBase
    {
        protected CrossReferencerBase(IMSPHelper mspHelper, I_IPMDAR_Settings settings) : base(mspHelper, settings) { }

        /// <summary>
        /// The option holding the saved field constant; with no saved constant, or one not offered, the None option (null where the list has none).
        /// </summary>
        protected IMSPField GetSelectedFieldFromSettings(IEnumerable<IMSPField> options, PjField? fieldConstant)
        {
            return options.FirstOrDefault(f => f != null && !f.IsNull && fieldConstant.HasValue && f.FieldConstant == fieldConstant.Value)
                ?? options.FirstOrDefault(f => f != null && f.IsNull);
        }
    }
}
