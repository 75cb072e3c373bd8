/*
 * Gives the redundant logic remover a readonly IMSPIntegratedProjectHelper, held in _mph.
 */
using MSProjectUtilities.MultiProject;
namespace TalteRo.Toolbox
{
    public partial class RedundantLogicRemover
    {
        private readonly IMSPIntegratedProjectHelper _mph;
    }
}
