/*
 * Holds range and completion data gathered for one handoff code.
 */
using System;

namespace TalteRo.MultiProject {
    internal class RemoteHandoffData {

        public string HandoffCode { get; set; }
        public HandoffType HandoffCategory { get; set; }
        public DateTime MinStart { get; set; }
        public DateTime MaxStart { get; set; }
        public DateTime MinFinish { get; set; }
        public DateTime MaxFinish { get; set; }
        public bool AllComplete { get; set; }

        /// <summary>
        /// Each minimum starts at DateTime.MaxValue and each maximum at MinValue, and AllComplete
        /// starts true, so an instance that has received no data keeps these starting values.
        /// </summary>
        public RemoteHandoffData() {
            AllComplete = true;
            MinStart = DateTime.MaxValue;
            MaxStart = DateTime.MinValue;
            MinFinish = DateTime.MaxValue;
            MaxFinish = DateTime.MinValue;
        }
    }
}
