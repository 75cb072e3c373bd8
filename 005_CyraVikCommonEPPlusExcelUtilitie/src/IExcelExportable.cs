namespace CyraVik.Common.EPPlusExcelUtilities
{
    /// <summary>Marks a row class whose public properties are written to an Excel sheet.</summary>
    public interface IExcelExportable
    {
    }
}
