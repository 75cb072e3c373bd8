/*
 * Checks that ShowCenteredIn shows a form centred over the window passed as its owner.
 */
using System.Drawing;
using System.Windows.Forms;
using CyraVik.Common.Extensions;
using Xunit;

namespace CyraVik.Shared.Tests
{
    public class WindowExtensionTests
    {
        [Fact]
        public void FormIsShownCentredOverItsParent()
        {
            using (var parent = new Form { StartPosition = FormStartPosition.Manual, Location = new Point(100, 100), Size = new Size(800, 600) })
            using (var form = new Form { Size = new Size(200, 100) })
            {
                parent.Show();
                IWin32Window owner = parent;
                form.ShowCenteredIn(ref owner);
                Assert.True(form.Visible);
                // The parent's centre is (100 + 800/2, 100 + 600/2) = (500, 400); taking away half
                // of the form's 200 by 100 size gives (400, 350).
                Assert.Equal(new Point(400, 350), form.Location);
            }
        }
    }
}
