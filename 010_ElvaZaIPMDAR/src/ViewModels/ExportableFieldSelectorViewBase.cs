/*
 * Base for field selector view models that need the Project helper alongside the shared settings.
 */
using MSProjectUtilities;
using ElvaZa.IPMDAR.Settings;

namespace ElvaZa.IPMDAR.ViewModels
{
    public abstract class ExportableFieldSelectorViewBase : IPMDARViewModelBase
    {
        public ExportableFieldSelectorViewBase(IMSPHelper mspHelper, I_IPMDAR_Settings settings) : base(settings)
        {
            _mspHelper = mspHelper;
        }
    }
}
