/*
 * Lists the outcomes of a find or filter, success or one of three errors. Also declares the
 * finder's IMSPApp and the lookup setting's IMSPField.
 */
using MSProjectUtilities;
using MSProjectUtilities.Fields;

namespace JalviLio.FindAndFilter
{
    public enum FindFilterResult
    {
        Success,
        NullSelectionError,
        FieldNotFoundError,
        SelectionNotFoundError
    }

    public partial class MSPFinder
    {
        private readonly IMSPApp _mspApp;
    }

    public partial class LookupSetting
    {
        private IMSPField _field;
    }
}
