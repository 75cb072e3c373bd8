/*
 * Link setting names for marking receivers complete, logging link notes to a text field, and
 * copying dates to a field.
 */
namespace TalteRo.MultiProject
{
    public enum NewLinkSettingName
    {
        BRASATECMultiProjectLink_MarkReceiversComplete, 
        
        BRASATECMultiProjectLink_LogLinkNotes,
        
        BRASATECMultiProjectLink_LinkLogTextField,
        
        BRASATECMultiProjectLink_CopyDates,
        
        BRASATECMultiProjectLink_DateCopyField,
    }
}
