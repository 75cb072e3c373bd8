/*
 * Defines the per-task log row of a one-to-one sync and the result object that collects those
 * rows. The EpplusTableColumn attributes set each column's Excel header and order. The result's
 * constructor creates its list empty, so rows can be added straight away.
 */
using OfficeOpenXml.Attributes;
using Prism.Mvvm;
using System.Collections.Generic;
using System.Threading.Tasks;

namespace TalteRo.MultiProject
{
    public class OneToOneSyncLog
    {
        [EpplusTableColumn(Header = "One-To-One UID", Order = 1)]
        public string PUID { get; set; }

        [EpplusTableColumn(Header = "Task UID", Order = 2)]
        public int UniqueID { get; set; }

        [EpplusTableColumn(Header = "Task Name", Order = 3)]
        public string Name { get; set; }

        [EpplusTableColumn(Header = "Task Project", Order = 4)]
        public string Project { get; set; }

        [EpplusTableColumn(Header = "Sync Success", Order = 5)]
        public bool SyncSuccess { get; set; }
    }

    public class OneToOneSyncResult
    {
        public List<OneToOneSyncLog> TasksSynchronized { get; set; }

        public OneToOneSyncResult()
        {
            TasksSynchronized = new List<OneToOneSyncLog>();
        }
    }
}
