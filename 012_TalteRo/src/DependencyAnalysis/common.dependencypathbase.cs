/*
 * Base for one traced dependency path: a name, an ordered list of path tasks and a flag for
 * negative driving slack. The path owns its tasks: disposing it disposes every listed task and
 * then empties the list.
 */
using MSProjectUtilities.MultiProject;
using System;
using System.Collections.Generic;

namespace TalteRo.DependencyAnalysis
{
    public abstract class DependencyPathBase<TTask> : IDependencyPath<TTask>, IDisposable where TTask : IPathTask
    {
        #region Public Properties

        public string Name { get; set; }
        public List<TTask> PathTasks { get; } = new List<TTask>();
        public bool HasNegativeDrivingSlack { get; set; }
        #endregion
        #region Overrides

        public override string ToString()
        {
            // An unnamed or blank-named path falls back to object.ToString, which gives the type
            // name.
            if (string.IsNullOrWhiteSpace(Name))
            {
                return base.ToString();
            }
            return Name;
        }
        #endregion

        #region ClEANUP
        public virtual void Dispose()
        {
            PathTasks.ForEach(x => x.Dispose());
            PathTasks.Clear();
        }
        #endregion
    }
}
