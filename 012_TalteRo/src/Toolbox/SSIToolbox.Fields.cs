/*
 * Gives the toolbox a readonly IMSPHelper, which can be assigned only in a constructor.
 */
using MSProjectUtilities;
namespace TalteRo.Toolbox
{
    public partial class SSIToolbox
    {
        private readonly IMSPHelper _mspHelper;
    }
}
