/*
 * Holds the resource export options: which MS Project fields supply the resource name and the
 * element of cost, and six flags choosing which baseline, remaining and actual work and cost
 * values are included. The six flags go through Prism's SetProperty and raise PropertyChanged on
 * change, while the two field selections are plain auto-properties that notify nothing. The
 * constructor runs ResetToDefault, so every instance starts from the same defaults.
 */
using Microsoft.Office.Interop.MSProject;
using Prism.Mvvm;
using CyraVik.Common;
using CyraVik.Common.Settings;
using System;

namespace ElvaZa.IPMDAR.Settings
{
    /// <summary>
    /// Contains the settings associated with creating the resource related files.
    /// </summary>
    public class IPMDAR_ResourceSettings : BindableBase, IResettable
    {
        private bool includeBaselineWork;
        private bool includeBaselineCost;
        private bool includeRemainingWork;
        private bool includeRemainingCost;
        private bool includeActualWork;
        private bool includeActualCost;

        public event EventHandler AfterReset;

        public PjField ResourceNameField { get; set; }
        public PjField ElementOfCostField { get; set; }
        public bool IncludeBaselineWork { get => includeBaselineWork; set => SetProperty(ref includeBaselineWork, value, "IncludeBaselineWork"); }
        public bool IncludeBaselineCost { get => includeBaselineCost; set => SetProperty(ref includeBaselineCost, value, "IncludeBaselineCost"); }
        public bool IncludeRemainingWork { get => includeRemainingWork; set => SetProperty(ref includeRemainingWork, value, "IncludeRemainingWork"); }
        public bool IncludeRemainingCost { get => includeRemainingCost; set => SetProperty(ref includeRemainingCost, value, "IncludeRemainingCost"); }
        public bool IncludeActualWork { get => includeActualWork; set => SetProperty(ref includeActualWork, value, "IncludeActualWork"); }
        public bool IncludeActualCost { get => includeActualCost; set => SetProperty(ref includeActualCost, value, "IncludeActualCost"); }

        /// <summary>
        /// Creates a new instance of <see cref="IPMDAR_ResourceSettings"/>
        /// </summary>
        public IPMDAR_ResourceSettings() => ResetToDefault();

        /// <summary>
        /// Resets all settings to default values.
        /// </summary>
        public void ResetToDefault()
        {
            // By default only baseline work and remaining work are included; every cost value and
            // actual work start excluded.
            IncludeBaselineWork = true;
            IncludeBaselineCost = false;
            IncludeRemainingWork = true;
            IncludeRemainingCost = false;
            IncludeActualWork = false;
            IncludeActualCost = false;

            // These pick which MS Project resource fields to read, not the values themselves: the
            // name comes from the Name field and the element of cost from the Type field.
            ResourceNameField = PjField.pjResourceName;
            ElementOfCostField = PjField.pjResourceType;
        }
    }
}
