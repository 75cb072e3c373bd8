/*
 * Base class for path-task rows, shared by the connecting and directional path models: unique ID,
 * name, start, finish, trace log and project. EPPlus column attributes set the header and order of
 * each exported column. The text versions of the dates carry EpplusIgnore, so they stay bindable
 * but are left out of exports.
 */
using OfficeOpenXml.Attributes;
using Prism.Mvvm;
using System;

namespace MibeTra.Models
{
    public abstract class DependencyPathTaskModel : BindableBase
    {
        private int _uniqueID;
        private string _name;
        private DateTime _startDate;
        private string _startDateText;
        private DateTime _finishDate;
        private string _finishDateText;
        private string _traceLog;
        private string _project;

        /// <summary>
        /// Orders 3 to 6 here leave 1 and 2 for DirectionalPathTaskModel's focus-task columns and 7
        /// and 8 for the subclasses' own columns.
        /// </summary>
        [EpplusTableColumn(Header = "Unique ID", Order = 4)]
        public int UniqueID
        {
            get { return _uniqueID; }
            set { SetProperty(ref _uniqueID, value); }
        }
        [EpplusTableColumn(Header = "Task Name", Order = 3)]
        public string Name
        {
            get { return _name; }
            set { SetProperty(ref _name, value); }
        }
        /// <summary>
        /// The yyyy-MM-dd format applies to the exported cell. StartDateText comes from
        /// ToShortDateString and follows the current culture.
        /// </summary>
        [EpplusTableColumn(Header = "Start", NumberFormat = "yyyy-MM-dd", Order = 5)]
        public DateTime StartDate
        {
            get { return _startDate; }
            set { SetProperty(ref _startDate, value); }
        }
        [EpplusIgnore]
        public string StartDateText
        {
            get { return _startDateText; }
            set { SetProperty(ref _startDateText, value); }
        }
        [EpplusTableColumn(Header = "Finish", NumberFormat = "yyyy-MM-dd", Order = 6)]
        public DateTime FinishDate
        {
            get { return _finishDate; }
            set { SetProperty(ref _finishDate, value); }
        }
        [EpplusIgnore]
        public string FinishDateText
        {
            get { return _finishDateText; }
            set { SetProperty(ref _finishDateText, value); }
        }
        [EpplusTableColumn(Header = "Trace Log Value", Order = 9)]
        public string TraceLog
        {
            get { return _traceLog; }
            set { SetProperty(ref _traceLog, value); }
        }
        /// <summary>
        /// Order 10 makes Project the last exported column.
        /// </summary>
        [EpplusTableColumn(Order = 10)]
        public string Project
        {
            get { return _project; }
            set { SetProperty(ref _project, value); }
        }
        public override string ToString()
        {
            // A blank or whitespace name falls back to object's default, which is the type's full
            // name.
            if(string.IsNullOrWhiteSpace(Name)){ return base.ToString(); }
            return Name;
        }
    }
}
