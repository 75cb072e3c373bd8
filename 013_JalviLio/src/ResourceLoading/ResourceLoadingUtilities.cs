using Microsoft.Office.Interop.Excel;

namespace JalviLio.ResourceLoading
{
    public static class ResourceLoadingUtilities
    {
        /// <summary>
        /// Determine if this is already a resource loading document.  Then you could create one otherwise if you need to.
        /// </summary>
        public static bool ResourceLoadingDocumentIsOpen(Workbook wb)
        {
            // The template check is a narrower case of the any-sheet check below, so a true result
            // here would also come from that call.
            if (ResourceLoadingTemplateIsOpen(wb))
                return true;

            if (AResourceLoadingSheetIsOpen(wb))
                return true;

            return false;
        }

        /// <summary>
        /// Determine if the template document is loaded, which has a certain piece of key text in the first row.
        /// Then you could create one otherwise if you need to.
        /// </summary>
        public static bool ResourceLoadingTemplateIsOpen(Workbook wb)
        {
            foreach (Worksheet ws in wb.Worksheets)
            {
                if (ws.Name.Equals("template", System.StringComparison.CurrentCultureIgnoreCase))
                {
                    // UsedRange counts from its own first column, so the loop does not reach
                    // marker cells to the right of that count when leading columns are empty.
                    for (int i = 1; i <= ws.UsedRange.Columns.Count; i++)
                    {
                        // Text is the displayed cell text, so the marker matches only when it
                        // shows as typed, case ignored. A narrow column showing "####" would miss
                        // it.
                        if (ws.Cells[1, i].Text.Equals("msp res id>>", System.StringComparison.CurrentCultureIgnoreCase))
                            return true;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Determine if any sheet of the workbook has a certain piece of key text in the first row.
        /// Then you could create one otherwise if you need to.
        /// </summary>
        public static bool AResourceLoadingSheetIsOpen(Workbook wb)
        {
            foreach (Worksheet ws in wb.Worksheets)
            {
                for (int i = 1; i <= ws.UsedRange.Columns.Count; i++)
                {
                    if (ws.Cells[1, i].Text.Equals("msp res id>>", System.StringComparison.CurrentCultureIgnoreCase))
                        return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Create the document for a new resource loading set.  No options yet.
        /// </summary>
        public static Worksheet CreateResourceLoadingTemplate()
        {
            Application app = Globals.ThisAddIn.Application;
            Workbook newdoc = app.Workbooks.Add();
            Worksheet s = newdoc.Worksheets.Add();
            s.Name = "Template";
            // The new workbook's default sheets are removed so the workbook holds only the
            // template sheet. Excel refuses to delete the last sheet, so "Template" must be named
            // before this loop.
            foreach (Worksheet ws in newdoc.Worksheets)
            {
                if (ws.Name != s.Name)
                {
                    ws.Delete();
                }
            }

            //Set up headings 
            s.Cells[5, 1].Value = "Unique ID";
            s.Columns[1].ColumnWidth = 8.5;
            // Column 1 ends with the integer format "0"; the numeric NumberFormat assigned above
            // it does not survive this line.
            s.Columns[1].NumberFormat = 8.5;
            s.Columns[1].NumberFormat = "0";

            s.Cells[5, 2].Value = "Name";
            s.Columns[2].ColumnWidth = 38;

            s.Cells[5,3].Value = "Start";
            s.Columns[3].ColumnWidth = 8.5;
            s.Columns[3].NumberFormat = "M/d/yy;@";

            s.Cells[5,4].Value = "Finish";
            s.Columns[4].ColumnWidth = 8.5;
            s.Columns[4].NumberFormat = "M/d/yy;@";

            s.Cells[5,5].Value = "Duration";
            s.Columns[5].ColumnWidth = 8.5;

            s.Cells[5,6].Value = "% Complete";
            s.Columns[6].ColumnWidth = 11;

            s.Cells[5,7].Value = "Summary";
            s.Columns[7].ColumnWidth = 8.5;

            s.Cells[5,8].Value = "Res >>" + System.Environment.NewLine + "Sum Below";
            s.Columns[8].ColumnWidth = 13;
            s.Cells[4,8].Value = 0;
            s.Cells[4,8].NumberFormat = "$#,##0";
            // Rows 1 to 4 of column H carry the resource header labels. Later resource columns are
            // expected to follow this layout to the right.
            s.Cells[3,8].Value = "Rate>> and Cost (below)";
            s.Cells[3,8].WrapText = true;
            s.Cells[2,8].Value = "Type";
            // This cell holds the marker text that the lookup methods search for, ignoring case,
            // in row 1. Changing it breaks that detection.
            s.Cells[1,8].Value = "MSP Res ID>>";
            s.Cells[1,8].Font.Bold = true;

            // Centre and border the heading row.
            Range headingRange = s.Range[s.Cells[5, 1], s.Cells[5, 8]];
            headingRange.HorizontalAlignment = XlHAlign.xlHAlignCenter;
            headingRange.VerticalAlignment = XlVAlign.xlVAlignCenter;
            headingRange.Borders.LineStyle = XlLineStyle.xlContinuous;
            headingRange.Borders.ColorIndex = 0;
            headingRange.Borders.TintAndShade = 0;
            headingRange.Borders.Weight = XlBorderWeight.xlThin;
            s.Rows[5].EntireRow.RowHeight = 48;

            // Centre and border the resource header cells.
            Range resourceRange = s.Range[s.Cells[1, 8], s.Cells[4, 8]];
            resourceRange.HorizontalAlignment = XlHAlign.xlHAlignCenter;
            resourceRange.VerticalAlignment = XlVAlign.xlVAlignCenter;
            resourceRange.Borders.LineStyle = XlLineStyle.xlContinuous;
            resourceRange.Borders.ColorIndex = 0;
            resourceRange.Borders.TintAndShade = 0;
            resourceRange.Borders.Weight = XlBorderWeight.xlThin;
            // Rows 1 to 4 are fitted after wrapping is set, so the wrapped rate label sets its row
            // height.
            s.Rows["1:4"].EntireRow.AutoFit();

            // Colour the header areas.
            System.Drawing.ColorConverter cc = new System.Drawing.ColorConverter();
            Range resourceColumnRange = s.Range[s.Cells[1, 8], s.Cells[5, 8]];
            resourceColumnRange.Interior.Color = System.Drawing.ColorTranslator.ToOle((System.Drawing.Color)cc.ConvertFromString("#B8CCE4"));
            Range idNameRange = s.Range[s.Cells[1, 1], s.Cells[5, 2]];
            idNameRange.Interior.Color = System.Drawing.ColorTranslator.ToOle((System.Drawing.Color)cc.ConvertFromString("#B8CCE4"));
            Range taskDataRange = s.Range[s.Cells[1, 3], s.Cells[5, 7]];
            taskDataRange.Interior.Color = System.Drawing.ColorTranslator.ToOle((System.Drawing.Color)cc.ConvertFromString("#FFFF99"));

            Range filterRange = s.Range[s.Cells[5, 1], s.Cells[5, 7]];
            // The filter covers only the task columns A to G on the heading row, so column H and
            // beyond stay out of the filter.
            filterRange.AutoFilter(1, System.Type.Missing, XlAutoFilterOperator.xlAnd, System.Type.Missing, System.Type.Missing);

            // FreezePanes splits at the selected cell, so choosing I6 keeps rows 1 to 5 and
            // columns A to H visible while scrolling. It acts on the active window, so the new
            // workbook must still be active.
            s.Cells[6, 9].Select();
            app.ActiveWindow.FreezePanes = true;

            return s;
        }
    }
}
