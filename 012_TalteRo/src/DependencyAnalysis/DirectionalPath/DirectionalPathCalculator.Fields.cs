using MSProjectUtilities.MultiProject;
namespace TalteRo.DependencyAnalysis.DirectionalPath
{
    public partial class DirectionalPathCalculator
    {
        private readonly IMSPIntegratedProjectHelper _mph;
    }
}
