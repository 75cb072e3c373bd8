using MSProjectUtilities.MultiProject;
namespace TalteRo.DependencyAnalysis
{
    public abstract partial class TracePathBase
    {
        protected IMSPIntegratedProjectHelper _integratedProjHelper;
    }
}
