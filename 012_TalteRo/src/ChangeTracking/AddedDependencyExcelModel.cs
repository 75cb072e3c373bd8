/*
 * Flattens an added project dependency into a row object for an EPPlus Excel table, pairing the
 * dependency's tracking ID with its parent task's tracking ID and adding type and lag columns to
 * the base tracked-dependency fields.
 */
using System;
using OfficeOpenXml.Attributes;
using MSProjectUtilities;
using CyraVik.Common.TextServices;


namespace TalteRo.ChangeTracking
{
    public class AddedDependencyExcelModel : TrackedDependencyExcelModel
    {
        [EpplusTableColumn(Header = "Dependency Type")]
        public string DependencyType { get; set; }
        [EpplusTableColumn(Header = "Lag")]
        public string LagString { get; set; }
        /// <summary>
        /// The type is written as its description text and the lag as an already formatted string,
        /// so the sheet holds display text rather than raw values.
        /// </summary>
        public static AddedDependencyExcelModel FromAddedDependency(AddedPrjDependency addedDependency, MSPDependencyDirection depCat,
            Tasks.IEditablePrjTask parent)
        {
            var aded = new AddedDependencyExcelModel
            {
                DependencyTrackingUniqueID = addedDependency.TrackingUniqueID,
                ParentTrackingUniqueID = parent.TrackingUniqueID,
                DependencyType = addedDependency.CurrentType.DescriptionAttr(),
                LagString = addedDependency.CurrentLagString,
                DependencyCategory = depCat,
                ChangeMessage = addedDependency.ChangeMessage,
                ChangeNumber = addedDependency.ChangeNumber
            };
            return aded;
        }
    }
}
