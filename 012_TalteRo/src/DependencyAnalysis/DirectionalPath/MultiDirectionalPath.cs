/*
 * Combines a backward (predecessor) path and a forward (successor) path built from one focus
 * point, and answers queries over both. Every combined list puts backward results before forward
 * ones.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using System;
using System.Collections.Generic;
using System.Linq;

namespace TalteRo.DependencyAnalysis.DirectionalPath
{
    public class MultiDirectionalPath : IDisposable
    {
        public PathFocusPoint FocusPoint { get; set; }
        public SingleDirectionPath BackwardPath { get; private set; }
        public SingleDirectionPath ForwardPath { get; private set; }
        public bool HasNegativeDrivingSlack
        {
            get
            {
                return GetHasNegativeDrivingSlack();
            }
        }

        public MultiDirectionalPath(PathFocusPoint focusPoint)
        {
            FocusPoint = focusPoint;
            BackwardPath = new SingleDirectionPath(FocusPoint, MSPDependencyDirection.Predecessor);
            BackwardPath.PrimaryPath.Name = "Backward Path 01";
            ForwardPath = new SingleDirectionPath(FocusPoint, MSPDependencyDirection.Successor);
            ForwardPath.PrimaryPath.Name = "Forward Path 01";
        }

        /// <summary>
        /// True when either side reports negative driving slack; a null side counts as not
        /// negative.
        /// </summary>
        private bool GetHasNegativeDrivingSlack()
        {
            if ((BackwardPath != null && BackwardPath.HasNegativeDrivingSlack) || (ForwardPath != null && ForwardPath.HasNegativeDrivingSlack))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Gives an empty list when there is no focus point or neither side has a primary path.
        /// Otherwise it returns backward tasks followed by forward tasks, without removing
        /// duplicates.
        /// </summary>
        public List<DirectionalPathTask> GetAllPathTasks()
        {
            if (FocusPoint == null || (BackwardPath.PrimaryPath == null && ForwardPath.PrimaryPath == null))
            {
                return new List<DirectionalPathTask>();
            }
            List<DirectionalPathTask> allPathTasks = new List<DirectionalPathTask>();
            allPathTasks.AddRange(BackwardPath.GetAllPathTasks());
            allPathTasks.AddRange(ForwardPath.GetAllPathTasks());
            return allPathTasks;
        }
        /// <summary>
        /// Checks only the focus point, not the primary paths, before collecting both sides' MS
        /// Project task objects into one array.
        /// </summary>
        public Microsoft.Office.Interop.MSProject.Task[] GetAllPathTaskMSPTaskObjects()
        {
            if (FocusPoint == null)
            {
                return new Microsoft.Office.Interop.MSProject.Task[] { };
            }
            List<Microsoft.Office.Interop.MSProject.Task> tasks = new List<Microsoft.Office.Interop.MSProject.Task>();
            tasks.AddRange(BackwardPath.GetAllPathTaskMSPTaskObjects());
            tasks.AddRange(ForwardPath.GetAllPathTaskMSPTaskObjects());
            return tasks.ToArray();
        }
        public override string ToString()
        {
            if (FocusPoint == null || FocusPoint.PointTask == null)
            {
                return base.ToString();
            }
            return FocusPoint.PointTask.Name;
        }

        /// <summary>
        /// Disposes the focus point and both paths, then leaves all three properties null.
        /// </summary>
        public void Dispose()
        {
            FocusPoint.Dispose();
            FocusPoint = null;
            BackwardPath.Dispose();
            BackwardPath = null;
            ForwardPath.Dispose();
            ForwardPath = null;
        }
    }
}
