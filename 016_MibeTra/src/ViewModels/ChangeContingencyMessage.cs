/*
 * Carries a contingency index with a message text.
 */
namespace MibeTra.ViewModels
{
    public class ChangeContingencyMessage
    {
        public int ContingencyIndex { get; set; }
        public string Message { get; set; }
    }
}
