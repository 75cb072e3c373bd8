using System.Windows.Controls;
using System.Windows.Markup;

namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// A tab holding a group of tree view items stacked under one another.
    /// </summary>
    [ContentProperty(nameof(Items))]
    public class BRASATECTreeGroup : BRASATECTabItem
    {
        private readonly StackPanel panel = new StackPanel();

        public BRASATECTreeGroup()
        {
            Content = panel;
        }

        public UIElementCollection Items => panel.Children;
    }

    public class BRASATECStackPanel : StackPanel
    {
    }
}
