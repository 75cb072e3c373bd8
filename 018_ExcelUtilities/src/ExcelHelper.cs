/*
 * Holds an Excel application reached through COM, attaching to a running instance or starting one,
 * and switches it into a fast batch mode and back. Static helpers test for a running instance and
 * draw gridlines on a range.
 */
using System;
using Microsoft.VisualBasic;
using Excel = Microsoft.Office.Interop.Excel;

namespace ExcelUtilities
{
    public class ExcelHelper
    {
        private Excel.Application _xlApp;
        public Excel.Application ExcelApplication
        {
            get { return _xlApp; }
        }

        public ExcelHelper()
        {
            _xlApp = GetExcelApplicationObject();
        }

        /// <summary>
        /// Pair with OptimizeExcelEnd; until that call the screen stays frozen and formulas do not
        /// recalculate.
        /// </summary>
        public void OptimizeExcelStart()
        {
            _xlApp.ScreenUpdating = false;
            _xlApp.Calculation = Excel.XlCalculation.xlCalculationManual;
        }

        public void OptimizeExcelEnd()
        {
            _xlApp.ScreenUpdating = true;
            // Sets automatic calculation whatever mode was in effect before the start call.
            _xlApp.Calculation = Excel.XlCalculation.xlCalculationAutomatic;
        }

        public static Excel.Application GetExcelApplicationObject()
        {
            try
            {
                // GetObject with a null path throws when no Excel instance is running, which sends
                // control to CreateObject.
                return (Excel.Application)Microsoft.VisualBasic.Interaction.GetObject(null, "Excel.Application");
            }
            catch (Exception)
            {
                return (Excel.Application)Microsoft.VisualBasic.Interaction.CreateObject("Excel.Application");
            }
        }

        public static bool IsExcelOpen()
        {
            try
            {
                Excel.Application xlApp = (Excel.Application)Microsoft.VisualBasic.Interaction.GetObject(null, "Excel.Application");
                return true;
            }
            catch (Exception)
            {
                // Any exception, not only a missing instance, reports Excel as closed.
                return false;
            }

        }

        /// <summary>
        /// Draws continuous lines on all outer edges and every inner cell boundary of the range.
        /// </summary>
        public static void SetAllBorders(Excel.Range rng)
        {
            rng.Borders[Excel.XlBordersIndex.xlEdgeBottom].LineStyle = Excel.XlLineStyle.xlContinuous;
            rng.Borders[Excel.XlBordersIndex.xlEdgeRight].LineStyle = Excel.XlLineStyle.xlContinuous;
            rng.Borders[Excel.XlBordersIndex.xlEdgeLeft].LineStyle = Excel.XlLineStyle.xlContinuous;
            rng.Borders[Excel.XlBordersIndex.xlEdgeTop].LineStyle = Excel.XlLineStyle.xlContinuous;
            rng.Borders[Excel.XlBordersIndex.xlInsideHorizontal].LineStyle = Excel.XlLineStyle.xlContinuous;
            rng.Borders[Excel.XlBordersIndex.xlInsideVertical].LineStyle = Excel.XlLineStyle.xlContinuous;
        }

    }

}
