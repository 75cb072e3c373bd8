namespace CyraVik.Common.Forms
{
    /// <summary>
    /// Settings a caller hands to a dialog that browses for a file.
    /// </summary>
    public class FileDialogSettings
    {
        public string Title { get; set; }

        public string Filter { get; set; }

        public string InitialDirectory { get; set; }

        public bool MultiSelect { get; set; }
    }
}
