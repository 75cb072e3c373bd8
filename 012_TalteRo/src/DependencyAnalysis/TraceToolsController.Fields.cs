using MSProjectUtilities;
namespace TalteRo.DependencyAnalysis
{
    public partial class TraceToolsController
    {
        private readonly IMSPHelper _mspHelper;
    }
}
