/*
 * Display word for the receiver side, held in IMultiProjectHandoffSettings.ReceiverName.
 */
namespace TalteRo.MultiProject
{
    public enum ReceiverAlias
    {
        Receiver,
        Input,
        Getter,
        Taker
    }
}
