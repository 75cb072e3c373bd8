/*
 * Declares the two list-to-worksheet operations that callers resolve through the container.
 */
using OfficeOpenXml;
using System.Collections.Generic;

namespace CyraVik.Common.EPPlusExcelUtilities
{
    public interface ISSIExcelHelper
    {
        ExcelWorksheet CreateExcelSheetFromList<T>(IEnumerable<T> GenericList, ExcelPackage xlPackage, string WorkSheetName);
        ExcelWorksheet AddExcelSheetFromList<T>(IEnumerable<T> GenericList, ExcelWorkbook workbook, string WorkSheetName);

    }
}
