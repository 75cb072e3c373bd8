namespace CyraVik.Common.Forms.Utilities
{
    /// <summary>
    /// What SSIInputBox.Show hands back: OK is true only when the user confirmed, UserInput the text entered.
    /// </summary>
    public class SSIInputBoxResult
    {
        public bool OK { get; set; }

        public string UserInput { get; set; }
    }
}
