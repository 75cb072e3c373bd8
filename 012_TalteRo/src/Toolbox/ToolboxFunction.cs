/*
 * Menu choices for the toolbox, each with display text. Five of them share their names with
 * ISSIToolbox methods; the two redundant-logic choices differ only in scope, covering either the
 * entire project or just the selected tasks.
 */
using Microsoft.Office.Interop.MSProject;
using CyraVik.Common.TextServices;
using System.ComponentModel;
using System.Linq;

namespace TalteRo.Toolbox
{
    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum ToolboxFunction
    {
        [Description("Add Common Prefix")] AddCommonPrefix,
        [Description("Add Common Suffix")] AddCommonSuffix,
        [Description("Trim Text")] TrimText,
        [Description("Make Text Proper Case")] MakeTextProperCase,
        [Description("Goto Unique ID")] GotoUniqueID,
        [Description("Remove Redundant Logic from Entire Project")] RemoveRedundantLogicFromEntireProject,
        [Description("Remove Redundant Logic from Selected Tasks")] RemoveRedundantLogicFromSelectedTasks
    }
}
