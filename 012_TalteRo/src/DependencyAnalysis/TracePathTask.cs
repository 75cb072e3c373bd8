/*
 * One task found on a trace path, holding its Microsoft Project task, the focus task traced from,
 * its driving slack to that task, its log text and the dependency it was reached through; only
 * DragMinutes raises change notifications.
 */
using Microsoft.Office.Interop.MSProject;
using Prism.Mvvm;

namespace TalteRo.DependencyAnalysis
{  
    public class TracePathTask : BindableBase
    {
        public Task Task { get; set; }
        public Task PathFocusTask { get; set; }
        public int DrivingSlackMinutesToFocusTask { get; set; }
        public string TraceLog { get; set; }
        public TracePathDependency PathDependency { get; set; }
        private int _dragMinutes;

        public override string ToString()
        {
            if (Task == null)
            {
                return "Null";
            }
            return Task.Name.ToString();
        }

        public int DragMinutes
        {
            get { return _dragMinutes; }
            set { SetProperty(ref _dragMinutes, value); }
        }
    }
}
