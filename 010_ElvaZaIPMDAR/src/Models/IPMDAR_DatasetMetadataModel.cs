/*
 * Holds the editable dataset metadata (security marking, contractor, contract, program and EVMS
 * details) as bindable properties. Each setter goes through SetProperty, so bound views are
 * notified only when a value actually changes. The constructor calls ResetToDefault, which gives
 * every field a default, reads the reporting period end date from the active project of the
 * IMSPApp resolved from the Prism container, and then raises AfterReset. Because of that lookup,
 * the container must be able to resolve IMSPApp before any instance is created. Clone makes a deep
 * copy through a JSON round trip.
 */
using Prism.Ioc;
using Prism.Mvvm;
using CyraVik.Common.Settings;
using ElvaZa.IPMDAR.Enums;
using System;
using System.Dynamic;
using MSProjectUtilities;

namespace ElvaZa.IPMDAR.Models
{
    // Dataset Metadata

    public class IPMDAR_DatasetMetadataModel : BindableBase, IResettable, ICloneable
    {
        /// <summary>
        /// Raised as the last step of ResetToDefault, so handlers see every field already reset.
        /// During construction nothing can have subscribed yet, so only later resets reach
        /// handlers.
        /// </summary>
        public event EventHandler AfterReset;

        #region IPMDAR XML Schema 3.4

        #region IPMDAR_DatasetMetadata
        private string securityMarking;
        public string SecurityMarking
        {
            get => securityMarking;
            set => SetProperty(ref securityMarking, value);
        }

        private string distributionStatement;
        public string DistributionStatement
        {
            get => distributionStatement;
            set => SetProperty(ref distributionStatement, value);
        }

        private DateTime reportingPeriodEndDate;
        public DateTime ReportingPeriodEndDate
        {
            get => reportingPeriodEndDate;
            set => SetProperty(ref reportingPeriodEndDate, value);
        }

        #endregion

        #region IPMDAR_SourceSoftwareMetadata 

        #region ContractorInformation

        private string contractorName;
        public string ContractorName
        {
            get => contractorName;
            set => SetProperty(ref contractorName, value);
        }

        /// <summary>
        /// Null means no ID code type has been chosen; ResetToDefault puts it back to null.
        /// </summary>
        private ContractorIDCodeType? contractorIDCodeTypeID;
        public ContractorIDCodeType? ContractorIDCodeTypeID
        {
            get => contractorIDCodeTypeID;
            set => SetProperty(ref contractorIDCodeTypeID, value);
        }

        private string contractorIDCode;
        public string ContractorIDCode
        {
            get => contractorIDCode;
            set => SetProperty(ref contractorIDCode, value);
        }

        private string contractorAddress_Street;
        public string ContractorAddress_Street
        {
            get => contractorAddress_Street;
            set => SetProperty(ref contractorAddress_Street, value);
        }

        private string contractorAddress_City;
        public string ContractorAddress_City
        {
            get => contractorAddress_City;
            set => SetProperty(ref contractorAddress_City, value);
        }

        private string contractorAddress_State;
        public string ContractorAddress_State
        {
            get => contractorAddress_State;
            set => SetProperty(ref contractorAddress_State, value);
        }

        private string contractorAddress_Country;
        public string ContractorAddress_Country
        {
            get => contractorAddress_Country;
            set => SetProperty(ref contractorAddress_Country, value);
        }

        private string contractorAddress_ZipCode;
        public string ContractorAddress_ZipCode
        {
            get => contractorAddress_ZipCode;
            set => SetProperty(ref contractorAddress_ZipCode, value);
        }

        private string pointOfContactName;
        public string PointOfContactName
        {
            get => pointOfContactName;
            set => SetProperty(ref pointOfContactName, value);
        }

        private string pointOfContactTitle;
        public string PointOfContactTitle
        {
            get => pointOfContactTitle;
            set => SetProperty(ref pointOfContactTitle, value);
        }

        private string pointOfContactTelephone;
        public string PointOfContactTelephone
        {
            get => pointOfContactTelephone;
            set => SetProperty(ref pointOfContactTelephone, value);
        }

        private string pointOfContactEmail;
        public string PointOfContactEmail
        {
            get => pointOfContactEmail;
            set => SetProperty(ref pointOfContactEmail, value);
        }

        #endregion

        #region ContractInformation

        private string contractName;
        public string ContractName
        {
            get => contractName;
            set => SetProperty(ref contractName, value);
        }

        private string contractNumber;
        public string ContractNumber
        {
            get => contractNumber;
            set => SetProperty(ref contractNumber, value);
        }

        private string contractType;
        public string ContractType
        {
            get => contractType;
            set => SetProperty(ref contractType, value);
        }

        private string contractTaskOrEffortName;
        public string ContractTaskOrEffortName
        {
            get => contractTaskOrEffortName;
            set => SetProperty(ref contractTaskOrEffortName, value);
        }

        #endregion

        #region ProgramInformation

        private string programName;
        public string ProgramName
        {
            get => programName;
            set => SetProperty(ref programName, value);
        }

        private string programPhase;
        public string ProgramPhase
        {
            get => programPhase;
            set => SetProperty(ref programPhase, value);
        }

        #endregion

        #region EVMSInformation

        /// <summary>
        /// The field starts as false, but the constructor's ResetToDefault sets it to null straight
        /// away, so a new instance reports null.
        /// </summary>
        private bool? eVMSAccepted = false;
        public bool? EVMSAccepted
        {
            get => eVMSAccepted;
            set => SetProperty(ref eVMSAccepted, value);
        }

        private DateTime? evmsAcceptanceDate;
        public DateTime? EVMSAcceptanceDate
        {
            get => evmsAcceptanceDate;
            set => SetProperty(ref evmsAcceptanceDate, value);
        }

        #endregion

        #endregion

        #endregion


        public IPMDAR_DatasetMetadataModel()
        {
            ResetToDefault();

        }

        /// <summary>
        /// Sets each field in turn through its property. A view bound to an existing instance
        /// therefore gets one change notification per field whose value differs from the default.
        /// </summary>
        public void ResetToDefault()
        {
            // The security marking is the only text field given a non-empty default; all the other
            // text fields become empty strings rather than null.
            SecurityMarking = "UNCLASSIFIED";
            DistributionStatement = string.Empty;
            // The application is resolved on every reset rather than stored, so the date follows
            // whichever project is active at the time of the call.
            var msProjApp = ContainerLocator.Container.Resolve<IMSPApp>();
            // The project's status date, as returned by ProjectStatusDate, becomes the default end
            // of the reporting period.
            ReportingPeriodEndDate = msProjApp.Application.ActiveProject.ProjectStatusDate();
            ContractorName = string.Empty;
            ContractorIDCodeTypeID = null;
            ContractorIDCode = string.Empty;
            ContractorAddress_Street = string.Empty;
            ContractorAddress_City = string.Empty;
            ContractorAddress_State = string.Empty;
            ContractorAddress_Country = string.Empty;
            ContractorAddress_ZipCode = string.Empty;
            PointOfContactName = string.Empty;
            PointOfContactTitle = string.Empty;
            PointOfContactTelephone = string.Empty;
            PointOfContactEmail = string.Empty;
            ContractName = string.Empty;
            ContractNumber = string.Empty;
            ContractType = string.Empty;
            ContractTaskOrEffortName = string.Empty;
            ProgramName = string.Empty;
            ProgramPhase = string.Empty;
            // Acceptance is left unknown (null), while its date defaults to the current local
            // time, clock time included, not just today's date.
            EVMSAccepted = null;
            EVMSAcceptanceDate = DateTime.Now;
            // The null-conditional call makes a reset with no subscribers a no-op.
            AfterReset?.Invoke(this, EventArgs.Empty);

        }

        public object Clone()
        {
            // Deep copy through serialization. Only properties that Json.NET can read and write
            // are copied, and AfterReset subscribers are not carried over. Json.NET builds the
            // copy through the public constructor, so the copy runs ResetToDefault and its
            // container lookup before the serialized values overwrite its properties.
            return Newtonsoft.Json.JsonConvert.DeserializeObject<IPMDAR_DatasetMetadataModel>(Newtonsoft.Json.JsonConvert.SerializeObject(this));
        }
    }
}
