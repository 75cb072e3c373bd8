/*
 * Data shapes for the multi-project tools. Rows are logged when external links are converted and
 * handoff milestones are created, and EPPlus attributes export them as spreadsheet tables.
 * Internal records describe externally linked tasks and their cross-project links. There is also
 * the outcome of integrating subprojects, and per-subproject naming data that is bound to the UI
 * and written as JSON. The result classes create their lists in their constructors, so callers can
 * add to them without null checks.
 */
using TalteRo.MultiProject;
using MSProject = Microsoft.Office.Interop.MSProject;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using OfficeOpenXml.Attributes;
using MSProjectUtilities.MultiProject;
using Newtonsoft.Json;
using Prism.Mvvm;

namespace TalteRo.MultiProject.Models
{
    #region Export Models

    /// <summary>
    /// One row per converted external link. The EPPlus Order values set the column order:
    /// predecessor project first, then its UID and name, and the same for the successor.
    /// </summary>
    public class ConvertedExternalLinkLog
    {
        #region Public Properties
        [EpplusTableColumn(Header = "Predecessor UID", Order = 2)]
        public int FromUID { get; set; }

        [EpplusTableColumn(Header = "Predecessor Project", Order = 1)]
        public string FromProject { get; set; }

        [EpplusTableColumn(Header = "Predecessor Name", Order = 3)]
        public string FromName { get; set; }

        [EpplusTableColumn(Header = "Successor UID", Order = 5)]
        public int ToUID { get; set; }

        [EpplusTableColumn(Header = "Successor Project", Order = 4)]
        public string ToProject { get; set; }

        [EpplusTableColumn(Header = "Successor Name", Order = 6)]
        public string ToName { get; set; }

        [EpplusTableColumn(Header = "Link Type", Order = 7)]
        public string LinkType { get; set; }

        [EpplusTableColumn(Header = "Lag", Order = 8)]
        public string Lag { get; set; }

        [EpplusTableColumn(Header = "Handoff Code Assigned", Order = 8)]
        public string HandoffCodeAssigned { get; set; }

        /// <summary>
        /// True when no existing milestone could take the handoff code and a new one was made for
        /// it.
        /// </summary>
        [EpplusTableColumn(Header = "Handoff Milestone Created?", Order = 8)]
        public bool HadToCreateHandoffMilestone { get; set; }

        #endregion
    }

    /// <summary>
    /// One row per handoff milestone created during conversion. It records the code given and
    /// whether the milestone was flagged as giving, receiving or both, since the two flags are
    /// independent.
    /// </summary>
    public class CreatedHandoffMilestoneLog
    {
        #region Public Properties
        [EpplusTableColumn(Header = "Milestone Name", Order = 1)]
        public string MilestoneName { get; set; }

        [EpplusTableColumn(Header = "Handoff Code Assigned", Order = 2)]
        public string HandoffCode { get; set; }

        [EpplusTableColumn(Header = "Flagged as Giver?", Order = 3)]
        public bool IsGiver { get; set; }

        [EpplusTableColumn(Header = "Flagged as Receiver?", Order = 4)]
        public bool IsReceiver { get; set; }

        #endregion
    }

    /// <summary>
    /// Collects both log kinds from one conversion run; the lists start empty, never null.
    /// </summary>
    public class ExternalLinksConversionResult
    {
        #region Public Properties
        public List<ConvertedExternalLinkLog> ConvertedExternalLinks { get; set; }
        public List<CreatedHandoffMilestoneLog> CreatedHandoffMilestones { get; set; }

        #endregion

        #region CTOR
        public ExternalLinksConversionResult()
        {
            ConvertedExternalLinks = new List<ConvertedExternalLinkLog>();
            CreatedHandoffMilestones = new List<CreatedHandoffMilestoneLog>();
        }
        #endregion
    }

    #endregion

    #region Private Models
    /// <summary>
    /// Describes a task with links to or from other projects. Its external predecessor and
    /// successor links sit in two dictionaries keyed by an int, and both dictionaries start empty.
    /// </summary>
    internal class ExternallyLinkedTaskInfo
    {
        internal MSProject.Task TaskObj { get; set; }
        internal string ProjectName { get; set; }
        internal int TaskIntegratedUniqueID { get; set; }
        internal Dictionary<int, ExternalDependencyInfo> ExternalPredecessors { get; set; } = new Dictionary<int, ExternalDependencyInfo>();
        internal Dictionary<int, ExternalDependencyInfo> ExternalSuccessors { get; set; } = new Dictionary<int, ExternalDependencyInfo>();

        #region Overrides

        public override string ToString()
        {
            // Falls back to the type name unless both a project name and a nonzero integrated ID
            // are set; ID 42 in project "A" gives "42 - A".
            if (string.IsNullOrWhiteSpace(ProjectName) || TaskIntegratedUniqueID == 0)
            {
                return base.ToString();
            }
            return string.Format("{0} - {1}", TaskIntegratedUniqueID, ProjectName);
        }
        #endregion
    }

    /// <summary>
    /// One cross-project link between two described tasks, keeping the Project link type and the
    /// lag as text rather than as a number.
    /// </summary>
    internal class ExternalDependencyInfo
    {
        internal ExternallyLinkedTaskInfo From { get; set; }
        internal ExternallyLinkedTaskInfo To { get; set; }
        internal MSProject.PjTaskLinkType LinkType { get; set; }
        internal string LagString { get; set; }
    }

    #endregion

    public class IntegrationResult
    {
        public List<string> IntegratedSubprojects { get; set; }
        public List<string> FailedSubprojects { get; set; }

        /// <summary>
        /// Success means no subproject failed, even if none were integrated: two empty lists give
        /// true.
        /// </summary>
        public bool IsSuccessful
        {
            get
            {
                return !FailedSubprojects.Any();
            }
        }

        public IntegrationResult()
        {
            IntegratedSubprojects = new List<string>();
            FailedSubprojects = new List<string>();
        }
    }

    /// <summary>
    /// Bindable naming entry for one subproject. Setters go through SetProperty, which stores the
    /// value and raises PropertyChanged only when it differs.
    /// </summary>
    public class LinkedSubprojectConversionInfo : BindableBase
    {
        #region Private Fields
        private string _subprojectName;
        private string _subprojectAbbreviaton;
        #endregion

        #region Public Fields
        /// <summary>
        /// A public field, not a property, so it raises no change notification. It is left out of
        /// spreadsheet export and starts at 0, though Newtonsoft with default settings still writes
        /// public fields to JSON.
        /// </summary>
        [EpplusIgnore()]
        public int CurrentHandoffNumber = 0;
        #endregion

        #region Public Properties
        /// <summary>
        /// The JSON names match the spreadsheet headers, so stored JSON and exported tables use the
        /// same spaced labels.
        /// </summary>
        [EpplusTableColumn(Header = "Subproject Name", Order = 1)]
        [JsonProperty(PropertyName = "Subproject Name")]
        public string SubprojectName
        {
            get => _subprojectName;
            set => SetProperty(ref _subprojectName, value);
        }

        [EpplusTableColumn(Header = "Subproject Abbreviation", Order = 2)]
        [JsonProperty(PropertyName = "Subproject Abbreviation")]
        public string SubprojectAbbreviation
        {
            get => _subprojectAbbreviaton;
            set => SetProperty(ref _subprojectAbbreviaton, value);
        }
        #endregion
    }

    #region UI Models

    /// <summary>
    /// Row shape for one subproject to distribute; the start and end IDs are kept as strings, not
    /// numbers.
    /// </summary>
    public class SubprojectDistributeDto
    {
        #region Properties

        public string Empty { get; set; }
        public string ProjectName { get; set; }
        public string StartID { get; set; }
        public string EndID { get; set; }

        #endregion
    }
    #endregion
}
