/*
 * Adds what a reviewer needs to accept one change: its kind, its messages, its number and its
 * acceptance state.
 */
namespace TalteRo.ChangeTracking
{
    public interface IAcceptableTrackedChange : ITrackedChange
    {
        AcceptableChangeType EventType { get; }

        string ChangeMessage { get; }

        string VerboseChangeMessage { get; set; }

        bool Accepted { get; set; }

        int ChangeNumber { get; set; }

        bool CanAccept { get; }

    }
}
