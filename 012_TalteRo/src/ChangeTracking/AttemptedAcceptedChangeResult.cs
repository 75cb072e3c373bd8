/*
 * Reports whether accepting a tracked change worked, with an accompanying message.
 */
namespace TalteRo.ChangeTracking
{
    public class AttemptedAcceptedChangeResult
    {

        public bool Success { get; set; }
        public string Message { get; set; }
    }
}
