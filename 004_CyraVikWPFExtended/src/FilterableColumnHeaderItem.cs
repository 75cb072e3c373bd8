/*
 * Bindable item that wraps one PropertyInfo and carries a display name, a checked flag and a
 * visibility flag. Each of these raises change notification through Prism's SetProperty. An item
 * whose PropertyInfo is null acts as the select-all entry.
 */
using Prism.Mvvm;
using System.Reflection;

namespace CyraVik.WPF.Extended
{
    public class FilterableColumnHeaderItem : BindableBase
    {
        private bool isChecked;
        private string name;
        private bool visible = true;

        public bool Visible
        {
            get { return visible; }
            set
            {
                SetProperty(ref visible, value);
            }
        }

        /// <summary>
        /// Decided only by a null PropertyInfo, so setting PropertyInfo to null later also turns an
        /// item into the select-all entry.
        /// </summary>
        public bool IsSelectAll()
        {
            return PropertyInfo == null;
        }

        public FilterableColumnHeaderItem(PropertyInfo propertyInfo)
        {
            PropertyInfo = propertyInfo;
            // With a null property, Name stays null. Otherwise GetName supplies it, preferring a
            // DescriptionAttribute over the plain property name.
            if (propertyInfo == null)
                return;
            Name = propertyInfo.GetName();
        }

        public bool IsChecked
        {
            get { return isChecked; }
            set
            {
                SetProperty(ref isChecked, value);
            }
        }

        public string Name
        {
            get { return name; }
            set
            {
                SetProperty(ref name, value);
            }
        }

        public PropertyInfo PropertyInfo { get; set; }
    }
}
