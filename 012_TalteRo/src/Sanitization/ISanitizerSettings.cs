/*
 * Settings contract for a schedule sanitizer. Boolean switches choose whole categories to delete
 * or clear (resource sheet and assignments, views, tables, filters, groups, macros, custom
 * properties, cost rates, baseline work and cost), while name lists pick individual items of each
 * kind. Through its base interfaces it can also be saved, reset and disposed.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using CyraVik.Common.Settings;
using System;
using System.Collections.Generic;

namespace TalteRo.Sanitization
{
    public interface ISanitizerSettings : ISavableSettings, IResettable, IDisposable
    {
        bool DeleteResourceSheet { get; set; }
        bool DeleteResourceAssignments { get; set; }
        bool DeleteAllViews { get; set; }
        bool DeleteAllTaskTables { get; set; }
        bool DeleteAllResourceTables { get; set; }
        bool DeleteAllTaskFilters { get; set; }
        bool DeleteAllResourceFilters { get; set; }
        bool DeleteAllTaskGroups { get; set; }
        bool DeleteAllResourceGroups { get; set; }
        bool DeleteAllMacros { get; set; }
        bool DeleteAllCustomProperties { get; set; }
        bool ClearResourceCostRates { get; set; }
        bool ClearBaselineWork { get; set; }
        bool ClearBaselineCost { get; set; }
        /// <summary>
        /// PjField is the Microsoft Project field enumeration, so this array names the fields the
        /// sanitizer works on; OperationOption is the same scope type that schedule-health settings
        /// use for RunFor.
        /// </summary>
        PjField[] FieldsToSanitize { get; set; }
        OperationOption SanitizationOption { get; set; }
        List<string> TaskTablesToSanitize { get; set; }
        List<string> ResourceTablesToSanitize { get; set; }
        List<string> TaskFiltersToSanitize { get; set; }
        List<string> ResourceFiltersToSanitize { get; set; }
        List<string> TaskGroupsToSanitize { get; set; }
        List<string> ResourceGroupsToSanitize { get; set; }
        List<string> MacrosToSanitize { get; set; }
        List<string> CustomPropertiesToSanitize { get; set; }
        /// <summary>
        /// SummaryPropertiesToSanitize is the only name list here with no matching Delete or Clear
        /// switch above.
        /// </summary>
        List<string> SummaryPropertiesToSanitize { get; set; }
        List<string> ViewsToSanitize { get; set; }
    }
}
