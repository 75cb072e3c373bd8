/*
 * Chooses givers, receivers or both when collecting handoffs.
 */
namespace TalteRo.MultiProject
{
    public enum HandoffGetType
    {
        Givers,
        Receivers,
        All
    }
}
