/*
 * Marks a handoff as the giver or receiver side.
 */
namespace TalteRo.MultiProject
{
    public enum HandoffType
    {
        Giver,
        Receiver
    }
}
