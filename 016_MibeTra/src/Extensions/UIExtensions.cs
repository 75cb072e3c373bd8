/*
 * Walks up the WPF visual tree from an element and returns the nearest ancestor of the requested
 * type, or null once the root is passed.
 */
using System.Windows;
using System.Windows.Media;


namespace MibeTra.Extensions
{
	public static class UIExtensions
    {
        public static T FindParentOfType<T>(this DependencyObject child) where T : DependencyObject
        {
            DependencyObject parentObject = child;
            do
            {
                // The start element itself is never tested; the first check is on its parent.
                parentObject = VisualTreeHelper.GetParent(parentObject);

                var result = parentObject as T;
                if (result != null)
                    return result;
            } while (parentObject != null);
            return null;
        }
    }
}
