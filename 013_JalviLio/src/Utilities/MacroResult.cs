/*
 * Macro outcome: success, the XLAM could not be opened, or the macro could not be run.
 */
namespace JalviLio.Utilities
{
    public enum MacroResult
    {
        Success,
        Error_Couldnt_Open_XLAM,
        Error_Couldnt_Run_Macro
    }
}
