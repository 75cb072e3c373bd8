using System;

namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// Shows the details of a row in a dialog; the grid's more information link calls it.
    /// </summary>
    public interface IMoreInformationLinkEditor
    {
        void ShowDialog(object datasource);
    }

    /// <summary>
    /// Marks a property whose cell shows a link (MoreDetailsPlaceHolder) that opens the editor
    /// type Clicked on the row.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class MoreInformationLinkAttribute : Attribute
    {
        public MoreInformationLinkAttribute(string moreDetailsPlaceHolder, Type clicked)
        {
            MoreDetailsPlaceHolder = moreDetailsPlaceHolder;
            Clicked = clicked;
        }

        public string MoreDetailsPlaceHolder { get; }
        public Type Clicked { get; }
        public string ToolTip { get; set; }

        public void ShowClickedDialog(object datasource)
        {
            ((IMoreInformationLinkEditor)Activator.CreateInstance(Clicked)).ShowDialog(datasource);
        }
    }
}
