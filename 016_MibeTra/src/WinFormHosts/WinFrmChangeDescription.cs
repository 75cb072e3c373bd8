using System.Drawing;
using System.Windows.Forms;

namespace MibeTra.WinFormHosts
{
    /// <summary>
    /// Shows the full description of a tracked change, read only, in front of the given window.
    /// </summary>
    public class WinFrmChangeDescription : Form
    {
        public WinFrmChangeDescription(string description)
        {
            Text = "Change Description";
            Size = new Size(600, 400);
            StartPosition = FormStartPosition.CenterParent;
            Controls.Add(new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, Dock = DockStyle.Fill, Text = description });
        }

        public static void ShowForm(string description, IWin32Window owner)
        {
            using (var frm = new WinFrmChangeDescription(description))
                frm.ShowDialog(owner);
        }
    }
}
