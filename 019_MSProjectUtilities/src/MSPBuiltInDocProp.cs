/*
 * Built-in document property names, each carrying its displayed text in a Description attribute
 * that the description type converter exposes in place of the member name.
 */
using CyraVik.Common.TextServices;
using System.ComponentModel;

namespace MSProjectUtilities
{
  [TypeConverter(typeof(EnumDescriptionTypeConverter))]
  public enum MSPBuiltInDocProp
  {
    [Description("Title")]
    Title,
    [Description("Subject")]
    Subject,
    [Description("Author")]
    Author,
    [Description("Keywords")]
    Keywords,
    [Description("Comments")]
    Comments,
    [Description("Template")]
    Template,
    /// <summary>
    /// Member names replace spaces with underscores, so code that needs the displayed property name
    /// must read the Description, not the member name.
    /// </summary>
    [Description("Last author")]
    Last_Author,
    [Description("Revision number")]
    Revision_Number,
    [Description("Application name")]
    Application_Name,
    /// <summary>
    /// Members have no explicit values and are numbered from 0 in declaration order, so inserting
    /// one shifts every later value.
    /// </summary>
    [Description("Creation date")]
    Creation_date,
    [Description("Last save time")]
    Last_save_time,
    [Description("Total editing time")]
    Total_editing_time,
    [Description("Security")]
    Security,
    [Description("Category")]
    Category,
    [Description("Format")]
    Format,
    [Description("Manager")]
    Manager,
    [Description("Company")]
    Company,
    [Description("Hyperlink base")]
    Hyperlink_base,
    [Description("Content type")]
    Content_type,
    [Description("Content status")]
    Content_status,
    [Description("Language")]
    Language,
    [Description("Document version")]
    Document_version
  }
}
