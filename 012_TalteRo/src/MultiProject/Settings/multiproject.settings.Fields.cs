
namespace TalteRo.MultiProject.Settings
{
    public partial class DistributeSubprojectSettings
    {
        private MSProjectUtilities.Fields.IMSPField _copyUIDSelectedField;
    }
}
