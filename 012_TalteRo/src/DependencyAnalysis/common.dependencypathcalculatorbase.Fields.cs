using MSProjectUtilities.MultiProject;
namespace TalteRo.DependencyAnalysis
{
    public abstract partial class DependencyPathCalculatorBase<TSettings, TOut>
    {
        protected readonly IMSPIntegratedProjectHelper _mph;
    }
}
