/*
 * Builds EPPlus worksheets from object collections or from a single object's properties, and
 * cleans up worksheet and table names so Excel will accept them. The two list methods fill a
 * styled table starting at A1 and then call SetSheetDateTimeFormats to apply culture-based date
 * and time formats by column position. The name helpers are static, and they can also make a name
 * unique against a set of names the caller already holds.
 */
using OfficeOpenXml;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;

namespace CyraVik.Common.EPPlusExcelUtilities
{
    /// <summary>
    /// Helper for building worksheets; the sheet-creating methods return null instead of throwing
    /// when any step fails.
    /// </summary>
    public class BRASATECExcelHelper : ISSIExcelHelper
    {
        public BRASATECExcelHelper()
        {
        }

        /// <summary>
        /// Adds a new sheet named WorkSheetName to the package and loads the list into it as a
        /// table with a header row. Returns the sheet, or null if anything throws, such as a
        /// duplicate sheet name.
        /// </summary>
        public ExcelWorksheet CreateExcelSheetFromList<T>(IEnumerable<T> GenericList, ExcelPackage xlPackage, string WorkSheetName)
        {
            ExcelWorksheet xlWorkSheet = null;
            try
            {
                xlWorkSheet = xlPackage.Workbook.Worksheets.Add(WorkSheetName);

                // The true argument writes a header row in row 1, which is why only row 1 is
                // centred below.
                var datasource = xlWorkSheet.Cells["A1"].LoadFromCollectionWithAttributes(GenericList, true, OfficeOpenXml.Table.TableStyles.Light9);
                xlWorkSheet.Row(1).Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Center;

                // Set date/time number formats per the current culture.
                SetSheetDateTimeFormats<T>(xlWorkSheet);

                // Autofit runs last so the column widths reflect the number formats set just
                // before it.
                datasource.AutoFitColumns();
            }
            catch (Exception ex)
            {
                xlWorkSheet = null;
            }
            return xlWorkSheet;
        }

        /// <summary>
        /// Does the same work as CreateExcelSheetFromList, but adds the sheet to an existing
        /// workbook instead of going through a package.
        /// </summary>
        public ExcelWorksheet AddExcelSheetFromList<T>(IEnumerable<T> GenericList, ExcelWorkbook workbook, string WorkSheetName)
        {
            ExcelWorksheet xlWorkSheet = null;
            try
            {
                xlWorkSheet = workbook.Worksheets.Add(WorkSheetName);

                var datasource = xlWorkSheet.Cells["A1"].LoadFromCollectionWithAttributes(GenericList, true, OfficeOpenXml.Table.TableStyles.Light9);
                xlWorkSheet.Row(1).Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Center;
                // Set date/time number formats per the current culture.
                SetSheetDateTimeFormats<T>(xlWorkSheet);
                datasource.AutoFitColumns();
            }
            catch (Exception ex)
            {
                xlWorkSheet = null;
            }
            return xlWorkSheet;
        }

        /// <summary>
        /// Writes one row per property: column A holds the name and column B holds the value as
        /// text. For example, a Name property holding "Ann" fills A1 with "Name" and B1 with "Ann".
        /// </summary>
        public ExcelWorksheet CreateWorksheetFromObject(object obj, ExcelPackage xlPackage, string workSheetName)
        {
            ExcelWorksheet xlWorkSheet = null;
            try
            {
                xlWorkSheet = xlPackage.Workbook.Worksheets.Add(workSheetName);

                var properties = obj.GetType().GetProperties();

                for (int i = 0; i < properties.Count(); i++)
                {
                    xlWorkSheet.Cells[i + 1, 1].Value = properties[i].Name;
                    // A null property value leaves the cell empty. Values are stored as strings,
                    // so numbers and dates lose their native Excel type.
                    xlWorkSheet.Cells[i + 1, 2].Value = properties[i].GetValue(obj)?.ToString();
                }

            }
            catch (Exception ex)
            {
                // Any failure, such as a property whose getter throws, gives null instead of a
                // partial sheet.
                xlWorkSheet = null;
            }

            return xlWorkSheet;
        }

        /// <summary>
        /// Iterates over the properties of type T and sets number formats for any DateTime or TimeSpan properties
        /// using the current culture's ShortDatePattern (for DateTime) or ShortTimePattern (for TimeSpan),
        /// as columns map sequentially starting at column 1.
        /// </summary>
        private void SetSheetDateTimeFormats<T>(ExcelWorksheet ws)
        {
            var props = typeof(T).GetProperties(BindingFlags.Public | BindingFlags.Instance);
            var dateFormat = CultureInfo.CurrentCulture.DateTimeFormat;
            string dateFormatString = dateFormat.ShortDatePattern;
            string timeFormatString = dateFormat.ShortTimePattern;

            for (int i = 0; i < props.Length; i++)
            {
                var p = props[i];
                var t = p.PropertyType;

                // Plain DateTime -> date-only format (no time)
                if (t == typeof(DateTime) || t == typeof(DateTime?))
                {
                    ws.Column(i + 1).Style.Numberformat.Format = dateFormatString;
                }
                // TimeSpan -> treat as time
                else if (t == typeof(TimeSpan) || t == typeof(TimeSpan?))
                {
                    ws.Column(i + 1).Style.Numberformat.Format = timeFormatString;
                }
            }
        }

        /// <summary>
        /// Opens the workbook file and returns the sheet names in workbook order. Unlike the sheet
        /// builders, this method lets exceptions pass through to the caller.
        /// </summary>
        public List<string> GetWorksheetNames(System.IO.FileInfo WorkbookFileInfo)
        {
            var retVal = new List<string>();

            // The using block disposes the package, so the file is released once the names have
            // been copied.
            using (ExcelPackage package = new ExcelPackage(WorkbookFileInfo))
            {
                var xlWorkBook = package.Workbook;
                foreach (var ws in xlWorkBook.Worksheets)
                {
                    retVal.Add(ws.Name);
                }
            }
            return retVal;
        }

        /// <summary>
        /// Cleans up a sheet name in a fixed order: default the name, replace characters, trim, cap
        /// the length, then make it unique.
        /// </summary>
        public static string MakeSafeWorksheetName(string worksheetName, HashSet<string> existingWorksheetNames = null)
        {
            if (string.IsNullOrWhiteSpace(worksheetName))
                worksheetName = "Sheet1";

            // Replace invalid characters with underscore
            char[] invalidChars = { '\\', '/', '?', '*', '[', ']', ':' };
            foreach (var c in invalidChars)
                worksheetName = worksheetName.Replace(c, '_');

            // Trim spaces and apostrophes
            worksheetName = worksheetName.Trim();
            // Only one leading apostrophe and one trailing apostrophe are removed, and trimming
            // happens before this step.
            if (worksheetName.StartsWith("'"))
                worksheetName = worksheetName.Substring(1);
            if (worksheetName.EndsWith("'"))
                worksheetName = worksheetName.Substring(0, worksheetName.Length - 1);

            // Ensure not empty after cleanup
            if (string.IsNullOrWhiteSpace(worksheetName))
                worksheetName = "Sheet1";

            // Ensure length is <= 31
            if (worksheetName.Length > 31)
                worksheetName = worksheetName.Substring(0, 31);

            // Ensure uniqueness if set provided
            if (existingWorksheetNames != null)
            {
                // The membership check uses the set's own comparer, so case sensitivity depends on
                // how the caller built the set.
                if (!existingWorksheetNames.Contains(worksheetName))
                    return worksheetName;

                string baseName = worksheetName;
                int suffix = 2;
                while (true)
                {
                    string suffixStr = $" ({suffix})";
                    // The base is cut so that base plus suffix stays within 31 characters. With "
                    // (2)", which is 4 characters, the base keeps at most 27, so "Report" becomes
                    // "Report (2)".
                    int maxBaseLength = 31 - suffixStr.Length;
                    string trimmedBase = baseName.Length > maxBaseLength ? baseName.Substring(0, maxBaseLength) : baseName;
                    string candidate = trimmedBase + suffixStr;
                    if (!existingWorksheetNames.Contains(candidate))
                        return candidate;
                    // The loop ends only when it finds a name that is not in the set. The set is
                    // never changed here, so the caller must add the returned name before the next
                    // call.
                    suffix++;
                }
            }

            return worksheetName;
        }

        // Make a safe Excel table name.
        public static string MakeSafeTableName(string name, HashSet<string> existingTableNames = null)
        {
            // Replace invalid chars with underscore
            var safe = new string(name.Select(c => char.IsLetterOrDigit(c) ? c : '_').ToArray());
            // Every non-alphanumeric character has already become '_', so this fallback only
            // catches an empty input.
            if (string.IsNullOrWhiteSpace(safe))
                safe = "Table1";
            // A leading digit gets an underscore prefix, so "9 Sales" becomes "_9_Sales". The
            // 40-character cap is applied after the prefix.
            if (char.IsDigit(safe[0]))
                safe = "_" + safe;
            if (safe.Length > 40)
                safe = safe.Substring(0, 40);

            // Ensure uniqueness if set provided
            if (existingTableNames != null)
            {
                if (!existingTableNames.Contains(safe))
                    return safe;

                // More readable uniqueness strategy: base + "_2", "_3", ...
                string baseName = safe;
                int suffix = 2;
                while (true)
                {
                    string suffixStr = $"_{suffix}";
                    // Leave at most 40 chars total
                    int maxBaseLength = 40 - suffixStr.Length;
                    string trimmedBase = baseName.Length > maxBaseLength ? baseName.Substring(0, maxBaseLength) : baseName;
                    string candidate = trimmedBase + suffixStr;
                    if (!existingTableNames.Contains(candidate))
                        return candidate;
                    // Like the worksheet version, this loop only checks the set and does not add
                    // the returned name to it.
                    suffix++;
                }
            }


            return safe;
        }
    } //  BRASATECExcelHelper
}
