/*
 * Base for Microsoft Project view models; the constructor stores the helper subclasses reach
 * through _mspHelper.
 */
using MSProjectUtilities;
using CyraVik.Common.Forms.ViewModels;

namespace MibeTra.ViewModels
{
    public abstract partial class MSProjectViewModelBase : CommonViewModelBase
    {
        public MSProjectViewModelBase(IMSPHelper mspHelper)
        {
            _mspHelper = mspHelper;
        }
    }

    
}
