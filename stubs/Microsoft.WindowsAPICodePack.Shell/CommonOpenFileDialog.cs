// Stands in for the Windows API Code Pack's CommonOpenFileDialog (Microsoft.WindowsAPICodePack.Dialogs).
// There is no user to pick a file here: ShowDialog returns Cancel unless a path was set beforehand through
// CommonOpenFileDialog.PresetFileName (by a host program or a test); that path is then taken, once, as the choice.
using System;

namespace Microsoft.WindowsAPICodePack.Dialogs
{
    public enum CommonFileDialogResult { None, Ok, Cancel }

    public class CommonOpenFileDialog : IDisposable
    {
        /// <summary>The path the next dialog shown returns as chosen; cleared when taken.</summary>
        public static string PresetFileName { get; set; }

        public CommonOpenFileDialog() { }
        public CommonOpenFileDialog(string title) { Title = title; }

        public string Title { get; set; }
        public bool IsFolderPicker { get; set; }
        public string InitialDirectory { get; set; }
        public string FileName { get; private set; }

        public CommonFileDialogResult ShowDialog()
        {
            FileName = PresetFileName;
            PresetFileName = null;
            return FileName == null ? CommonFileDialogResult.Cancel : CommonFileDialogResult.Ok;
        }

        public void Dispose() { }
    }
}
