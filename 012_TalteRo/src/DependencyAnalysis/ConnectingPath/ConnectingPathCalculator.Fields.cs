using MSProjectUtilities.MultiProject;
namespace TalteRo.DependencyAnalysis.ConnectingPath
{
    public partial class ConnectingPathCalculator
    {
        private readonly IMSPIntegratedProjectHelper _mph;
    }
}
