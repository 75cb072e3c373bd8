using System.Collections.Generic;
using System.Diagnostics;
using System.Windows;
using System.Windows.Media;

namespace CyraVik.WPF.Extensions
{
    public static class Extension
    {
        /// <summary>
        /// Major version of the hosting Office program (16 for Office 2016 and later), read from the
        /// running executable; 0 when the host is no Office program.
        /// </summary>
        public static int GetOfficeApplicationVersion()
        {
            try
            {
                var info = Process.GetCurrentProcess().MainModule.FileVersionInfo;
                var name = info.ProductName ?? string.Empty;
                return name.Contains("Microsoft Office") || name.Contains("Microsoft Project") ? info.FileMajorPart : 0;
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Visual descendants, each child before its own children; only direct children unless recurse.
        /// </summary>
        public static IEnumerable<DependencyObject> GetAllChildren(this DependencyObject parent, bool recurse = true)
        {
            for (int i = 0; i < VisualTreeHelper.GetChildrenCount(parent); i++)
            {
                var child = VisualTreeHelper.GetChild(parent, i);
                yield return child;
                if (recurse)
                    foreach (var c in child.GetAllChildren(true))
                        yield return c;
            }
        }
    }
}
