/*
 * Suspends Excel's automatic recalculation, alerts and screen redrawing, and restores them
 * afterwards. OptimizeStart saves the calculation mode and alert setting before changing them, and
 * OptimizeEnd writes those saved values back. OptimizeStart must run first, or OptimizeEnd
 * restores default field values.
 */
namespace CyraVik.MSExcel.Utilities
{
    using Microsoft.Office.Interop.Excel;

    using System;

    public interface IMSEOptimizer
    {
        void OptimizeEnd();
        void OptimizeStart(Boolean displayAlerts = false);
    }

    public class MSEOptimizer : IMSEOptimizer
    {
        private Microsoft.Office.Interop.Excel.Application? _xlApp;
        private XlCalculation _savedCalState;
        private Boolean _savedAlertsStatus;

        public MSEOptimizer(Application xlApp)
        {
            _xlApp = xlApp;
        }

        public void OptimizeStart(Boolean displayAlerts = false)
        {
            _savedCalState = _xlApp!.Calculation;
            _savedAlertsStatus = _xlApp.DisplayAlerts;
            _xlApp.Calculation = XlCalculation.xlCalculationManual;
            _xlApp.DisplayAlerts = displayAlerts;
            _xlApp.ScreenUpdating = false;
        }

        public void OptimizeEnd()
        {
            _xlApp!.Calculation = _savedCalState;
            _xlApp.DisplayAlerts = _savedAlertsStatus;
            // Screen updating is never saved, so it is always turned back on.
            _xlApp.ScreenUpdating = true;
        }
    }
}
