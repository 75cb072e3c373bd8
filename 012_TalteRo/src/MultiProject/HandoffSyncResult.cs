/*
 * Collects the outcome of one synchronization run as two lists, connection log rows and handoff
 * log rows, both created empty by the constructor.
 */
using System.Collections.Generic;

namespace TalteRo.MultiProject
{
    public class HandoffSyncResult
    {
        public List<SyncConnectionLog> ConnectionsMade { get; set;}
        public List<SyncHandoffLog> HandoffInfo { get; set; }

        public HandoffSyncResult()
        {
            ConnectionsMade = new List<SyncConnectionLog>();
            HandoffInfo = new List<SyncHandoffLog>();
        }
    }
}
