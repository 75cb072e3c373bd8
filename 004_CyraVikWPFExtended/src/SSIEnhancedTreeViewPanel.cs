/*
 * Panel that stacks its visible children from top to bottom and, when given more height than they
 * need, spreads the spare height into the gaps between them. MeasureOverride measures each visible
 * child against the full available size. ArrangeOverride reuses those desired sizes, so it relies
 * on a measure pass having run first. Hidden and collapsed children take no space.
 */
using System.Windows;
using System.Windows.Controls;

namespace CyraVik.WPF.Extended
{
    public class SSIEnhancedTreeViewPanel : Panel
    {
        protected override Size MeasureOverride(Size availableSize)
        {
            double totalHeight = 0;
            double maxWidth = 0;
            Size totalSize = new Size(0, 0);

            foreach (UIElement element in base.InternalChildren)
            {
                if (element.Visibility == Visibility.Visible)
                {
                    element.Measure(new Size(availableSize.Width, availableSize.Height));
                    if (element.DesiredSize.Width > maxWidth)
                        maxWidth = element.DesiredSize.Width;
                    totalHeight += element.DesiredSize.Height;
                }
            }

            // With unbounded width the panel asks for its widest child; otherwise it claims the
            // full available width. Height follows the same rule, using the summed child heights.
            totalSize.Width = double.IsPositiveInfinity(availableSize.Width)
                                ? maxWidth
                                : availableSize.Width;

            totalSize.Height = double.IsPositiveInfinity(availableSize.Height)
                                ? totalHeight
                                : availableSize.Height;
            return totalSize;
        }

        protected override Size ArrangeOverride(Size finalSize)
        {
            int visibleCount = 0;
            double totalHeight = 0;
            foreach (UIElement element in base.InternalChildren)
            {
                if (element.Visibility == Visibility.Visible)
                {
                    visibleCount++;
                    totalHeight += element.DesiredSize.Height;
                }
            }

            double extraPerItem = 0;
            if (visibleCount > 0)
            {
                var finalHeight = finalSize.Height;
                // Example: children of 20 and 30 placed in a height of 80 leave 30 spare, spread
                // over one gap, so the second child starts at 50. Three children of 20 in a height
                // of 100 start at 0, 40 and 80.
                if (finalHeight > totalHeight)
                {
                    extraPerItem = (finalHeight - totalHeight) / (visibleCount - 1);
                }
            }

            double currentX = 0;
            foreach (UIElement element in base.InternalChildren)
            {
                if (element.Visibility == Visibility.Visible)
                {
                    // currentX serves as the running vertical offset. Each child sits at the left
                    // edge at its desired size and is not stretched to the panel's width.
                    Rect rect = new Rect(new Point(0, currentX), element.DesiredSize);
                    element.Arrange(rect);
                    currentX += element.DesiredSize.Height + extraPerItem;
                }
            }
            return finalSize;
        }
    }
}
