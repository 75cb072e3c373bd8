/*
 * Draws its top edge as a line with an upward notch. OnRender must run first to create the
 * DrawingGroup that RedrawBorder later refills with a new notch position.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace CyraVik.WPF.Extended
{
    public class BRASATECAnimatedTabControlBorder: Border
    {
        private DrawingGroup _backingStore;
        public void RedrawBorder(double middlePoint) {
            if (_backingStore == null) return;

            // Open replaces the group's contents, and the group was already drawn in OnRender, so
            // this updates the screen without a new render pass. A centre of 210 gives a notch
            // from x 203 up to (210, -10) and down to 217.
            DrawingContext drawingContext = _backingStore.Open();
            Pen pen = new Pen(BorderBrush == null ? Brushes.Transparent : BorderBrush, 1.0);

            drawingContext.DrawLine(pen,
                new Point(0, 0),
                new Point(middlePoint - 7, 0));

            drawingContext.DrawLine(pen,
                new Point(middlePoint - 7, 0),
                new Point(middlePoint, -10));
            drawingContext.DrawLine(pen,
                new Point(middlePoint, -10),
                new Point(middlePoint + 7, 0));
            drawingContext.DrawLine(pen,
                new Point(middlePoint + 7, 0),
                new Point(ActualWidth, 0));

            drawingContext.Close();
        }
        protected override void OnRender(DrawingContext drawingContext)
        {
            _backingStore = new DrawingGroup();
            drawingContext.DrawDrawing(_backingStore);

            RedrawBorder(16);
        }
    }
}
