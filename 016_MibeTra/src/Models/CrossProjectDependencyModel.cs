/*
 * Wraps a Handoff as an Excel-exportable row. It keeps the handoff's code, giver, receiver and
 * task, and adds the task's unique ID, name and start and finish text as table columns.
 * FromCrossProjectDependencies maps a sequence by calling FromCrossProjectDependency on each item
 * with the same helper.
 */
using MSProjectUtilities.MultiProject;
using Newtonsoft.Json;
using OfficeOpenXml.Attributes;
using Prism.Mvvm;
using TalteRo.MultiProject;
using CyraVik.Common.EPPlusExcelUtilities;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;

namespace MibeTra.Models
{
    public class CrossProjectDependencyModel : Handoff, IExcelExportable
    {
        private int _uniqueID;
        [EpplusTableColumn(Header = "Unique ID", Order = 1)]
        public int UniqueID
        {
            get { return _uniqueID; }
            set { SetProperty(ref _uniqueID, value); }
        }

        private string _name;
        [EpplusTableColumn(Order = 2)]
        public string Name
        {
            get { return _name; }
            set { SetProperty(ref _name, value); }
        }

        private string _startText;
        [EpplusTableColumn(Header = "Start")]
        public string StartText
        {
            get { return _startText; }
            set { SetProperty(ref _startText, value); }
        }

        private string _finishText;
        [EpplusTableColumn(Header = "Finish")]
        public string FinishText
        {
            get { return _finishText; }
            set { SetProperty(ref _finishText, value); }
        }

        /// <summary>
        /// Returns null for a null handoff; otherwise the copied Task is read right away for the
        /// ID, name and dates, so a non-null handoff must carry a non-null Task.
        /// </summary>
        public static CrossProjectDependencyModel FromCrossProjectDependency(Handoff cpd, IMSPIntegratedProjectHelper mph)
        {
            if (cpd == null)
                return null;

            CrossProjectDependencyModel cpdModel = new CrossProjectDependencyModel();

            cpdModel.HandoffCode = cpd.HandoffCode;
            cpdModel.Giver = cpd.Giver;
            cpdModel.Receiver = cpd.Receiver;
            cpdModel.Task = cpd.Task;

            // With a helper, the ID comes from mph.GetTaskUID for the task; with a null helper it
            // falls back to the task's own UniqueID.
            if (mph != null)
                cpdModel.UniqueID = mph.GetTaskUID(cpdModel.Task);
            else
                cpdModel.UniqueID = cpdModel.Task.UniqueID;

            cpdModel.Name = cpdModel.Task.Name;
            // Start and finish are stored as the text that GetField returns for the start and
            // finish text fields, not as date values.
            cpdModel.StartText = cpdModel.Task.GetField(Microsoft.Office.Interop.MSProject.PjField.pjTaskStartText);
            cpdModel.FinishText = cpdModel.Task.GetField(Microsoft.Office.Interop.MSProject.PjField.pjTaskFinishText);

            return cpdModel;
        }

        public static List<CrossProjectDependencyModel> FromCrossProjectDependencies(IEnumerable<Handoff> cpds, IMSPIntegratedProjectHelper mph)
        {
            if (cpds == null)
                return null;

            List<CrossProjectDependencyModel> cpdModels = new List<CrossProjectDependencyModel>();

            foreach(var cpd in cpds)
            {
                // Null items are not skipped: FromCrossProjectDependency returns null for them, so
                // the list has exactly one entry per input and may contain nulls.
                cpdModels.Add(CrossProjectDependencyModel.FromCrossProjectDependency(cpd, mph));
            }

            return cpdModels;
        }
    }
}
