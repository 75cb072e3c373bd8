using MSProjectUtilities;
namespace TalteRo.MultiProject.Tools
{
    public partial class SubprojectDistributor
    {
        private readonly IMSPApp _mspApp;
    }
}
