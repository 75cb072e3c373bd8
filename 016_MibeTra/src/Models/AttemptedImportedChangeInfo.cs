/*
 * Flattens the outcome of one attempt to accept a tracked change into a plain record. It holds the
 * change's number, type text and verbose message, plus the attempt's success flag and message.
 */
using CyraVik.Common.TextServices;
using TalteRo.ChangeTracking;
using CyraVik.WPF.Extended;

namespace MibeTra.Models
{
    public class AttemptedImportedChangeInfo
    {
        public int ChangeNumber { get; set; }
        public string ChangeType { get; set; }
        public string ChangeDescription { get; set; }
        public bool Success { get; set; }
        public string Message { get; set; }

        public static AttemptedImportedChangeInfo Create(AttemptedAcceptedChangeResult attemptResult, IAcceptableTrackedChange change)
        {
            // Newlines in the attempt message become spaces, so a two-line message turns into one
            // line of text.
            return new AttemptedImportedChangeInfo()
            {
                ChangeType = change.EventType.DescriptionAttr(),
                Success = attemptResult.Success,
                ChangeNumber = change.ChangeNumber,
                ChangeDescription = change.VerboseChangeMessage,
                Message = attemptResult.Message.Replace("\n", " ")
            };
        }
    }
}
