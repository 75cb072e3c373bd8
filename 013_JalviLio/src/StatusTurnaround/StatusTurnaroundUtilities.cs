/*
 * Detects whether an Excel workbook holds a status sheet, and builds a new status sheet template,
 * either from scratch or by copying the "Template" sheet of a loaded add-in workbook. Detection
 * scans the row-1 cells of each worksheet for the text "status date", ignoring case. The template
 * check applies this only to sheets named "template". Both builders add a new workbook through the
 * add-in's Application, delete every sheet except the template and return that template.
 */
using Microsoft.Office.Interop.Excel;
using System;
using System.Linq;
using System.Runtime.InteropServices.WindowsRuntime;
using System.Threading.Tasks;

namespace JalviLio.StatusTurnaround
{
    public static class StatusTurnaroundUtilities
    {
        /// <summary>
        /// Tries the template-only check first, then falls back to the scan over every worksheet.
        /// </summary>
        public static bool StatusSheetDocumentIsOpen(Workbook wb)
        {
            if (StatusSheetTemplateIsOpen(wb))
            {
                return true;
            }

            if (AStatusSheetIsOpen(wb))
            {
                return true;
            }
          

            return false;
        }

        public static bool AStatusSheetIsOpen(Workbook wb)
        {

            foreach (Worksheet ws in wb.Worksheets)
            {
                // The loop runs from column 1 up to the used range's column count, but the used
                // range starts at its first used cell; for a used range C1:G2 the count is 5, so
                // columns A to E are checked.
                for (int i = 1; i <= ws.UsedRange.Columns.Count; i++)
                {
                    // Text is the cell's displayed text, lowercased so that a header such as
                    // "Project Status Date:" built below is matched.
                    if (ws.Cells[1, i].Text.ToLower().Contains("status date"))
                    {
                        return true;
                    }
                }
            }
           
            return false;

        }

        public static bool StatusSheetTemplateIsOpen(Workbook wb)
        {
            foreach (Worksheet ws in wb.Worksheets)
            {
                // Compares case-insensitively under the current culture, so the "Template" sheet
                // created below matches "template".
                if (ws.Name.Equals("template", StringComparison.CurrentCultureIgnoreCase))
                {
                    //Could be a template, so do the same as above
                    for (int i = 1; i <= ws.UsedRange.Columns.Count; i++)
                    {
                        if (ws.Cells[1, i].Text.ToLower().Contains("status date"))
                        {
                            return true;
                        }
                    }

                }
            }

            return false;
        }

        public static Worksheet CreateStatusSheetTemplate()
        {

            Workbook wb = Globals.ThisAddIn.Application.Workbooks.Add(System.Reflection.Missing.Value);

            // The new sheet is added first so that the loop below can delete every other default
            // sheet while this one survives.
            Worksheet masterTemplate = wb.Worksheets.Add(Type.Missing, Type.Missing, Type.Missing, Type.Missing);

            masterTemplate.Name = "Template";

            //delete other default sheets
            foreach (Worksheet ws in wb.Worksheets)
            {
                // This comparison is ordinal and case-sensitive, unlike the one in
                // StatusSheetTemplateIsOpen.
                if (ws.Name != masterTemplate.Name)
                {
                    ws.Delete();
                }
            }

            //Build Headers
            
            masterTemplate.Cells[1, 3].Value = "Project Status Date:";
            // Row 1 holds merged group headers over D:E and F:G, and row 2 holds the column names
            // beneath them.
            Range headerProjectStatus = masterTemplate.Range[masterTemplate.Cells[1, 4], masterTemplate.Cells[1, 5]];
            headerProjectStatus.Merge(Type.Missing);
            headerProjectStatus.Value = "Existing Dates in Schedule";
            Range headerUpdatedStatusLine = masterTemplate.Range[masterTemplate.Cells[1, 6], masterTemplate.Cells[1, 7]];
            headerUpdatedStatusLine.Merge(Type.Missing);
            headerUpdatedStatusLine.Value = "Updates Go Here";
            // Second Line
            masterTemplate.Cells[2, 1].Value = "Unique ID";
            masterTemplate.Cells[2, 2].Value = "ID";
            masterTemplate.Columns[2].ColumnWidth = 4;
            masterTemplate.Cells[2, 3].Value = "Task Name";
            masterTemplate.Columns[3].ColumnWidth = 40;
            masterTemplate.Cells[2, 4].Value = "Start";
            masterTemplate.Columns[4].ColumnWidth = 12;
            // The date format shows month/day/two-digit year, and the "@" section shows text
            // entries as typed.
            masterTemplate.Columns[4].NumberFormat = "M/d/yy;@";
            masterTemplate.Cells[2, 5].Value = "Finish";
            masterTemplate.Columns[5].ColumnWidth = 12;
            masterTemplate.Columns[5].NumberFormat = "M/d/yy;@";

           

            masterTemplate.Cells[2, 6].Value = "Updated Start";
            // AddComment attaches an Excel note to the header cell.
            masterTemplate.Cells[2, 6].AddComment("Actual Start");
            masterTemplate.Columns[6].ColumnWidth = 15;
            masterTemplate.Columns[6].NumberFormat = "M/d/yy;@";
            masterTemplate.Cells[2, 7].Value = "Updated Finish";
            masterTemplate.Cells[2, 7].AddComment("Actual Finish");
            masterTemplate.Columns[7].ColumnWidth = 15;
            masterTemplate.Columns[7].NumberFormat = "M/d/yy;@";
            
            //Set borders and shading and formatting
            Range usedRange = masterTemplate.Range[masterTemplate.Cells[1, 1], masterTemplate.Cells[2, 7]];

            // Border settings cover A1:G2, both header rows across all seven columns.
            usedRange.Borders.LineStyle = XlLineStyle.xlContinuous;
            usedRange.Borders.ColorIndex = 0;
            usedRange.Borders.TintAndShade = 0;
            usedRange.Borders.Weight = XlBorderWeight.xlMedium;

            System.Drawing.ColorConverter colorConvert = new System.Drawing.ColorConverter();

            // ColorTranslator.ToOle turns the parsed colour into the OLE integer that Excel
            // expects. Columns A to E get light grey and the update columns F and G get yellow.
            masterTemplate.Range[masterTemplate.Cells[1, 1], masterTemplate.Cells[2, 5]].Interior.Color = System.Drawing.ColorTranslator.ToOle((System.Drawing.Color)colorConvert.ConvertFromString("#D9D9D9"));
            masterTemplate.Range[masterTemplate.Cells[1, 6], masterTemplate.Cells[2, 7]].Interior.Color = System.Drawing.ColorTranslator.ToOle((System.Drawing.Color)colorConvert.ConvertFromString("#FFFF00"));

            masterTemplate.Rows[1].RowHeight = 24;
            masterTemplate.Rows[2].RowHeight = 24;
            masterTemplate.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignCenter;
            masterTemplate.UsedRange.VerticalAlignment = XlVAlign.xlVAlignCenter;
            masterTemplate.UsedRange.Font.Bold = true;
            // Column A holds the Unique ID header and is hidden from view.
            masterTemplate.Columns[1].Hidden = true;

            return masterTemplate;
        }

        public static Worksheet OpenXlamStatusSheetMasterTemplate()
        {
            //Get the loaded xlam's template, copy it to a new workbook, then remove the rest of the useless sheets
           
            Application xla = Globals.ThisAddIn.Application;

            Workbook statusXlam = null;

            // Looks up the loaded add-in workbook by the name constant from BRASATECExcelVBA.
            statusXlam = Globals.ThisAddIn.Application.Workbooks[JalviLio.Utilities.BRASATECExcelVBA.XLAM_FILE_NAME];
            
            if(statusXlam != null)
            {
                Workbook statusWorkbook = xla.Workbooks.Add();
                Worksheet template = statusXlam.Sheets["Template"];
                // Copy with a Before argument inserts the copy ahead of sheet 1, so it becomes the
                // first sheet and keeps the name "Template".
                template.Copy(statusWorkbook.Sheets[1]);

                foreach (Worksheet ws in statusWorkbook.Worksheets)
                {
                    // Deletes the new workbook's default sheets by comparing their names with the
                    // source sheet's name, leaving only the copy at index 1.
                    if (ws.Name != template.Name)
                    {
                        ws.Delete();
                    }
                }

                return statusWorkbook.Sheets[1];
            }
           


            // Reached only when the add-in workbook lookup yields null.
            return null;

        }
    }
}
