using Microsoft.Office.Interop.MSProject;
using Exception = System.Exception;
using System;

namespace MSProjectUtilities
{
    public class MSPOptimizer : IMSPOptimizer, IDisposable
    {
        public Application Application { get; set; }
        public PjCalculation OriginalCalculationState { get; private set; }
        public bool OriginalAlertsStatus { get; private set; }

        public MSPOptimizer(IMSPApp mspApp)
        {
            Application = mspApp.Application;
        }

        /// <summary>
        /// Records the settings before changing them so OptimizeEnd can put them back. Calling this
        /// twice without OptimizeEnd records the already-changed values.
        /// </summary>
        public void OptimizeStart(bool DisableAlerts = false)
        {
            if (Application != null)
            {
                OriginalCalculationState = Application.Calculation;
                OriginalAlertsStatus = Application.DisplayAlerts;

                if (DisableAlerts && Application.DisplayAlerts)
                {
                    Application.DisplayAlerts = false;
                }
                // Only automatic calculation is switched to manual; any other mode is left as it
                // is.
                if (Application.Calculation == PjCalculation.pjAutomatic)
                {
                    Application.Calculation = PjCalculation.pjManual;
                }

                # region Screen Updating
                //Make sure the normal view is the current window 
                //in case there are multiple open with the views not in sync.
                try
                {
                    // Each window activation is in its own try, so a failure on one still lets the
                    // other run and screen updating still gets turned off.
                    Application.WindowActivate(Type.Missing, Type.Missing, false);
                    if (Application.ScreenUpdating)
                    {
                        Application.ScreenUpdating = false;
                    }
                }
                catch (Exception ex)
                {
                    //use to catch errors
                }

                //Hide any window that is active 
                try
                {
                    Application.WindowActivate(Type.Missing, Type.Missing, true);
                    if (Application.ScreenUpdating)
                    {
                        Application.ScreenUpdating = false;
                    }
                }
                catch (Exception ex)
                {
                    //use to catch errors
                }
                #endregion
            }
        }

        /// <summary>
        /// Restores calculation and alerts to the values recorded by OptimizeStart, then turns
        /// screen updating back on for both windows whatever its state was before.
        /// </summary>
        public void OptimizeEnd()
        {
            if (Application != null)
            {
                // Calculation
                if (Application.Calculation != this.OriginalCalculationState)
                {
                    Application.Calculation = this.OriginalCalculationState;
                }

                if (Application.DisplayAlerts != this.OriginalAlertsStatus)
                {
                    Application.DisplayAlerts = this.OriginalAlertsStatus;
                }

                //Restore the window state.
                //1st: Make sure the normal view is the current window 
                //in case there are multiple open with the views not in sync.
                try
                {
                    Application.WindowActivate(Type.Missing, Type.Missing, false);
                    Application.ScreenUpdating = true;
                }
                catch (Exception ex)
                {
                    //use to catch errors
                }

                //2nd: Make any hidden window (yellow line) active.
                try
                {
                    // Application.Application points back to the same application object, so this
                    // is the same call path as the first block.
                    Application.Application.WindowActivate(Type.Missing, Type.Missing, true);
                    Application.ScreenUpdating = true;
                }
                catch (Exception ex)
                {
                    //use to catch errors
                }
            }
        }

        // Dispose of any Application instances
        public void Dispose()
        {
            // Only drops the reference; after this, both OptimizeStart and OptimizeEnd do nothing.
            Application = null;
        }
    }
}
