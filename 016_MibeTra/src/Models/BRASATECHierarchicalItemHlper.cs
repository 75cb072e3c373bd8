/*
 * Adds an extension method that flattens a hierarchical item tree into a caller-supplied list,
 * visiting each item before its children.
 */
using CyraVik.WPF.Extended.BRASATECDataGridModels;
using System.Collections.Generic;

namespace MibeTra.Models
{
    public static class BRASATECHierarchicalItemHlper
    {
        /// <summary>
        /// Appends the item itself, then recurses into each child, so a root with two leaf children
        /// yields three entries with the root first; a null Children ends that branch.
        /// </summary>
        public static void GetAllChildren(this ISSIHierarchicalItem item, ref List<ISSIHierarchicalItem> AllChildren)
        {
            AllChildren.Add(item);

            if(item.Children != null)
            {
                foreach(ISSIHierarchicalItem i in item.Children)
                {
                    i.GetAllChildren(ref AllChildren);
                }
            }
        }
    }
}
