/*
 * Groups one primary path and any near paths traced in a single dependency direction from a focus
 * point. The primary path is created in the constructor and linked back to this object, while
 * callers add near paths to the list. Task queries and the negative-slack check take the primary
 * path first, then the near paths in list order. Dispose releases all three parts.
 */
using MSProjectUtilities;
using System;
using System.Collections.Generic;
using System.Linq;

namespace TalteRo.DependencyAnalysis.DirectionalPath
{
    public class SingleDirectionPath : IDisposable
    {
        public PathFocusPoint FocusPoint { get; set; }

        public PrimaryPath PrimaryPath { get; set; }
        public List<NearSingleDirectionPath> NearPaths { get; } = new List<NearSingleDirectionPath>();
        public MSPDependencyDirection Direction { get; private set; }

        public bool HasNegativeDrivingSlack
        {
            get { return GetHasNegativeDrivingSlack(); }
        }

        public SingleDirectionPath(PathFocusPoint focusPoint, MSPDependencyDirection direction)
        {
            FocusPoint = focusPoint;
            Direction = direction;
            PrimaryPath = new PrimaryPath(this);
        }

        /// <summary>
        /// True when the primary path or at least one near path reports negative driving slack;
        /// with no near paths, the primary path alone decides.
        /// </summary>
        private bool GetHasNegativeDrivingSlack()
        {
            if(PrimaryPath.HasNegativeDrivingSlack ||
                NearPaths.Any(np => np.HasNegativeDrivingSlack))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Concatenates without removing duplicates, so a task on two paths appears twice; returns
        /// an empty list once Dispose has cleared PrimaryPath.
        /// </summary>
        public List<DirectionalPathTask> GetAllPathTasks()
        {
            if (PrimaryPath == null)
            {
                return new List<DirectionalPathTask>();
            }

            var ptList = new List<DirectionalPathTask>();
            PrimaryPath.PathTasks.ForEach(pt => { ptList.Add(pt); });

            foreach (var p in NearPaths)
            {
                p.PathTasks.ForEach(npt => { ptList.Add(npt); });
            }
            return ptList;
        }

        public Microsoft.Office.Interop.MSProject.Task[] GetAllPathTaskMSPTaskObjects()
        {
            if (PrimaryPath == null)
            {
                return new Microsoft.Office.Interop.MSProject.Task[] { };
            }

            var tList = new List<Microsoft.Office.Interop.MSProject.Task>();
            PrimaryPath.PathTasks.ForEach(pt => { tList.Add(pt.PathTask); });

            foreach (var p in NearPaths)
            {
                p.PathTasks.ForEach(npt => { tList.Add(npt.PathTask); });
            }
            return tList.ToArray();
        }


        public override string ToString()
        {
            if(FocusPoint == null)
            {
                return base.ToString();
            }

            // Any direction other than Predecessor is described as forward.
            if(Direction == MSPDependencyDirection.Predecessor)
            {
                return $"Backward Path to {FocusPoint.UniqueID}";
            }

            return $"Forward Path from {FocusPoint.UniqueID}";
        }

        /// <summary>
        /// FocusPoint and PrimaryPath are nulled after disposal, so the task queries and ToString
        /// fall back to their empty results; the NearPaths list keeps its disposed entries.
        /// </summary>
        public void Dispose()
        {
            FocusPoint.Dispose();
            FocusPoint = null;
            PrimaryPath.Dispose();
            PrimaryPath = null;
            NearPaths.ForEach(x=> x.Dispose());
        }
    }
}
