/*
 * Display word for the giver side, held in IMultiProjectHandoffSettings.GiverName.
 */
namespace TalteRo.MultiProject
{
    public enum GiverAlias
    {
        Giver,
        Provider,
        Output,
        Maker
    }
}
