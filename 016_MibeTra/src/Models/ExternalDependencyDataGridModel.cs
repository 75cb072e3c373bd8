/*
 * Extends an external dependency with read-only string and enum views for a data grid and Excel
 * export, plus a check flag that the export skips. FromExternalDependency copies the source
 * dependency's properties and formats driving slack and lag with the master project's settings. It
 * then builds SearchableText, so the search text includes the formatted slack.
 */
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using OfficeOpenXml.Attributes;
using Prism.Mvvm;
using CyraVik.Common.TextServices;
using System;
using System.Linq;
using System.Runtime.CompilerServices;

namespace MibeTra.Models
{
    public partial class ExternalDependencyDataGridModel : ExternalDependency
    {
        private bool _isChecked;
        [EpplusIgnore]
        public bool IsChecked
        {
            get { return _isChecked; }
            set { SetProperty(ref _isChecked, value); }
        }

        [EpplusTableColumn(Header = "Predecessor Master UID", Order = 2)]
        public string FromMasterUniqueIDString
        {
            get
            {
                // A missing master UID shows as "<Unknown>" instead of an empty cell.
                if(FromMasterUniqueID == null)
                    return "<Unknown>";

                return FromMasterUniqueID.ToString();
            }
        }

        [EpplusTableColumn(Header = "Predecessor % Complete", Order = 7)]
        public string FromPercentCompleteString
        {
            // Adds a trailing percent sign to the value, e.g. 50 becomes "50%".
            get { return FromPercentComplete.ToString() + "%"; }
        }

        [EpplusTableColumn(Header = "Successor Master UID", Order = 9)]
        public string ToMasterUniqueIDString
        {
            get
            {
                if (ToMasterUniqueID == null)
                    return "<Unknown>";

                return ToMasterUniqueID.ToString();
            }
        }

        [EpplusTableColumn(Header = "Successor % Complete", Order = 13)]
        public string ToPercentCompleteString
        {
            get { return ToPercentComplete.ToString() + "%"; }
        }        

        [EpplusTableColumn(Header = "Is Valid?", Order = 16)]
        public string IsValidString
        {
            get { return MSPFieldHelper.ConvertBoolToFlagFieldValue(IsValid); }
        }       

        [EpplusTableColumn(Header = "Link Type", Order = 14)]
        public MSPTaskLinkType LinkType
        {
            // Casts the stored Type to MSPTaskLinkType, so the column shows the enum name and not
            // the raw number.
            get { return (MSPTaskLinkType)this.Type; }
        }

        public void BuildSearchableText()
        {
            // Joins identifiers, names, paths, validity, link type description and driving slack
            // with spaces into one string for text search. It reads DrivingSlackString, so it must
            // run after that property is set. string.Join treats null parts as empty, which can
            // leave repeated spaces.
            SearchableText = string.Join(" ",
                FromMasterUniqueIDString?.ToString(),
                FromName,
                FromProjectFilePath,
                ToMasterUniqueID.ToString(),
                ToName,
                ToProjectFilePath,
                IsValidString,
                Type.DescriptionAttr(),
                DrivingSlackString);
        }

        public static ExternalDependencyDataGridModel FromExternalDependency(ExternalDependency eDep, Microsoft.Office.Interop.MSProject.Project masterPrj)
        {
            ExternalDependencyDataGridModel edDGM = new ExternalDependencyDataGridModel()
            {
                ExternalTaskSide = eDep.ExternalTaskSide,
                ExternalTask = eDep.ExternalTask,
                ExternalTaskUniqueID = eDep.ExternalTaskUniqueID,
                FromNativeUniqueID = eDep.FromNativeUniqueID,
                FromMasterUniqueID = eDep.FromMasterUniqueID,
                FromName = eDep.FromName,
                FromProjectFilePath = eDep.FromProjectFilePath,
                ToNativeUniqueID = eDep.ToNativeUniqueID,
                ToMasterUniqueID = eDep.ToMasterUniqueID,
                ToName = eDep.ToName,
                ToProjectFilePath = eDep.ToProjectFilePath,
                Type = eDep.Type,
                Lag = eDep.Lag,
                LagType = eDep.LagType,
                IsValid = eDep.IsValid,
                From = eDep.From,
                To = eDep.To,
                Issue = eDep.Issue,
                FromPercentComplete = eDep.FromPercentComplete,
                ToPercentComplete = eDep.ToPercentComplete,
                DrivingSlack = eDep.DrivingSlack
            };

            // The stored minutes are converted to day units (pjDays) using the master project's
            // settings; the result is labelled with "d" below, even though the local variable is
            // called minutes.
            double minutes = MSPDurationUtilities.ConvertMinutesToPrjDuration(edDGM.DrivingSlack,
                Microsoft.Office.Interop.MSProject.PjFormatUnit.pjDays, masterPrj);

            minutes = Math.Round(minutes, 2); //round to nearest 2 decimal values

            string spaceChar = masterPrj.SpaceBeforeTimeLabels ? " " : "";
            // Example: a value of 1.5 gives "1.5 d" when the project puts a space before time
            // labels, and "1.5d" otherwise.
            edDGM.DrivingSlackString = string.Format("{0}{1}d", minutes, spaceChar);

            // Lag is formatted according to its own LagType rather than being forced into days.
            edDGM.LagString = MSPDurationUtilities.ConvertDurationMinutesToDurationString(edDGM.Lag,
                edDGM.LagType, masterPrj);

            // Runs last, so the search text picks up the DrivingSlackString and IsValidString
            // values already set.
            edDGM.BuildSearchableText();

            return edDGM;
        }
    }
}
