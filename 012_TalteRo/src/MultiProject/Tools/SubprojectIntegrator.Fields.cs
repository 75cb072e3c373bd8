using MSProjectUtilities;
namespace TalteRo.MultiProject.Tools
{
    public partial class SubprojectIntegrator
    {
        private readonly IMSPApp _mspApp;
    }
}
