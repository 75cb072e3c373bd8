using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using Prism.Mvvm;

namespace CyraVik.WPF.Extended.BRASATECDataGridModels
{
    /// <summary>
    /// A row of a hierarchical SSIDataGrid: it knows its parent and children and carries the
    /// check, expand and visibility state the grid reads and writes.
    /// </summary>
    public interface ISSIFilterableItem
    {
        bool IsVisible { get; set; }
    }

    public interface ISSIHierarchicalItem : ISSIFilterableItem, INotifyPropertyChanged
    {
        string Name { get; set; }
        bool IsChecked { get; set; }
        bool IsExpanded { get; set; }
        ISSIHierarchicalItem Parent { get; set; }
        ObservableCollection<ISSIHierarchicalItem> Children { get; }
    }

    /// <summary>A row the grid draws struck through (text decoration and colour) while Strike is set.</summary>
    public interface IStrikeable
    {
        bool Strike { get; set; }
    }

    /// <summary>A row whose properties marked with MoreInformationLinkAttribute show a link instead of their text while CondenseInformation is set.</summary>
    public interface IMoreInformationLink
    {
        bool CondenseInformation { get; set; }
    }

    /// <summary>A row that names itself in the grid's loading window.</summary>
    public interface IWaitIndicatorItem
    {
        string WaitIndicatorName { get; }
    }

    public static class ISSIHierarchicalItemExtension
    {
        /// <summary>
        /// Every descendant of the item (not the item itself), depth first, each before its own children.
        /// </summary>
        public static IEnumerable<ISSIHierarchicalItem> GetAllChildren(this ISSIHierarchicalItem item)
        {
            if (item.Children == null)
                yield break;
            foreach (var child in item.Children)
            {
                yield return child;
                foreach (var c in child.GetAllChildren())
                    yield return c;
            }
        }
    }

    public class BRASATECHierarchicalItem : BindableBase, ISSIHierarchicalItem
    {
        private string name;
        private bool isChecked, isExpanded, isVisible = true;
        private ISSIHierarchicalItem parent;

        public string Name { get => name; set => SetProperty(ref name, value); }
        public bool IsChecked { get => isChecked; set => SetProperty(ref isChecked, value); }
        public bool IsExpanded { get => isExpanded; set => SetProperty(ref isExpanded, value); }
        public bool IsVisible { get => isVisible; set => SetProperty(ref isVisible, value); }
        public ISSIHierarchicalItem Parent { get => parent; set => SetProperty(ref parent, value); }
        public ObservableCollection<ISSIHierarchicalItem> Children { get; } = new ObservableCollection<ISSIHierarchicalItem>();

        /// <summary>
        /// Adds a child; setParent also makes this item the child's Parent.
        /// </summary>
        public void Add(ISSIHierarchicalItem child, bool setParent = true)
        {
            Children.Add(child);
            if (setParent)
                child.Parent = this;
        }

        public override string ToString() => Name;
    }
}
