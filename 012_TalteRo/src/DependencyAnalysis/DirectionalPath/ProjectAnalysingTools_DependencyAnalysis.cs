/*
 * Holds the value types for dependency analysis between Microsoft Project tasks.
 * ActiveInactiveDependency captures one link between an active and an inactive task together with
 * their unique IDs and lag. Two path classes bind to a parent SingleDirectionPath and take its
 * direction. InferedTaskDependency carries a link built from plain values instead of one read from
 * a project. ConnectingPath joins a start point and an end point and disposes both when it is
 * disposed.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using TalteRo.DependencyAnalysis.ConnectingPath;
using TalteRo.DependencyAnalysis.DirectionalPath;
using System;

namespace TalteRo.DependencyAnalysis.DirectionalPath
{
    public class ActiveInactiveDependency
    {
        #region Public Properties

        public Task ActiveTask { get; private set; }
        public Task InactiveTask { get; private set; }

        public int ActiveTaskUniqueID { get; private set; }
        public int InactiveTaskUniqueID { get; private set; }

        public PjFormatUnit LagType { get; private set; }
        public int LagMinutes { get; private set; }

        public PjTaskLinkType Type { get; private set; }

        #endregion

        #region Factories

        /// <summary>
        /// Looks up both unique IDs through the helper. Lag, lag type and link type are read once
        /// from dep at creation, so a later change to the project link does not show here.
        /// </summary>
        public static ActiveInactiveDependency Create(Task activeTask, Task inactiveTask, TaskDependency dep, IMSPIntegratedProjectHelper mph)
        {
            return new ActiveInactiveDependency()
            {
                ActiveTask = activeTask,
                InactiveTask = inactiveTask,
                ActiveTaskUniqueID = mph.GetTaskUID(activeTask),
                InactiveTaskUniqueID = mph.GetTaskUID(inactiveTask),
                LagMinutes = dep.LagMinutes(),
                LagType = dep.LagType,
                Type = dep.Type
            };
        }

        /// <summary>
        /// Same result as the helper overload, but the caller supplies the unique IDs, so no lookup
        /// through a project helper is needed.
        /// </summary>
        public static ActiveInactiveDependency Create(Task activeTask, int activeTaskUid, Task inactiveTask, int inactiveTaskUid, TaskDependency dep)
        {
            return new ActiveInactiveDependency()
            {
                ActiveTask = activeTask,
                InactiveTask = inactiveTask,
                ActiveTaskUniqueID = activeTaskUid,
                InactiveTaskUniqueID = inactiveTaskUid,
                LagMinutes = dep.LagMinutes(),
                LagType = dep.LagType,
                Type = dep.Type
            };
        }

        #endregion
    }

    public class NearSingleDirectionPath : DirectionalPathBase
    {
        #region Public Properties

        public SingleDirectionPath Parent { get; set; }

        public int Number { get; set; }

        #endregion

        /// <summary>
        /// Parent must not be null because its Direction is read at once. Direction is assigned
        /// only here, so a later reassignment of the parent's Direction does not reach this path.
        /// </summary>
        public NearSingleDirectionPath(SingleDirectionPath parent)
        {
            this.Parent = parent;
            this.Direction = parent.Direction;
        }

    }
    public class PrimaryPath : DirectionalPathBase
    {
        #region Public Properties

        public SingleDirectionPath Parent { get; set; }

        #endregion

        /// <summary>
        /// As with NearSingleDirectionPath, a null parent throws, and Direction is taken from the
        /// parent only once.
        /// </summary>
        public PrimaryPath(SingleDirectionPath parent)
        {
            this.Parent = parent;
            this.Direction = Parent.Direction;
        }
    }

    public class InferedTaskDependency : TaskDependency
    {
        /// <summary>
        /// Leaves FromUid and ToUid at zero. Callers that need unique IDs should use the other
        /// overload.
        /// </summary>
        public static InferedTaskDependency Create(Task predecessor, Task successor, PjTaskLinkType linkType, int lag, PjFormatUnit lagType)
        {
            return new InferedTaskDependency
            {
                From = predecessor,
                To = successor,
                Type = linkType,
                Lag = lag,
                LagType = lagType
            };
        }

        /// <summary>
        /// Index, Parent and Application are not set by either factory, so they keep their defaults
        /// (zero or null).
        /// </summary>
        public static InferedTaskDependency Create(Task predecessor, int predUid, Task successor, int succUid, PjTaskLinkType linkType, int lag, PjFormatUnit lagType)
        {
            return new InferedTaskDependency
            {
                From = predecessor,
                FromUid = predUid,
                To = successor,
                ToUid = succUid,
                Type = linkType,
                Lag = lag,
                LagType = lagType
            };
        }

        /// <summary>
        /// Delete and the Path accessors throw, because this object was built from values and has
        /// no project link behind it to act on.
        /// </summary>
        public new void Delete() => throw new NotSupportedException();
        public new string get_Path() => throw new NotSupportedException();
        public new void set_Path(object pbstrVal) => throw new NotSupportedException();

        public Task From { get; private set; }
        public int FromUid { get; private set; }

        public Task To { get; private set; }
        public int ToUid { get; private set; }

        public new PjTaskLinkType Type { get; set; }
        /// <summary>
        /// Declared as object to match the hidden member, but both factories store the int they are
        /// given.
        /// </summary>
        public new object Lag { get; set; }
        public new int Index { get; private set; }
        public new Task Parent { get; private set; }
        public new Application Application { get; private set; }
        public new PjFormatUnit LagType { get; private set; }
    }
}

namespace TalteRo.DependencyAnalysis.ConnectingPath
{
    public class ConnectingPath : DependencyPathBase<ConnectingPathTask>
    {
        #region Public properties

        public ConnectingPathPoint Start { get; private set; }
        public ConnectingPathPoint End { get; private set; }

        #endregion

        #region Constructor

        internal ConnectingPath() { }

        internal ConnectingPath(ConnectingPathPoint start, ConnectingPathPoint end)
        {
            Start = start;
            End = end;
        }

        #endregion
        #region Public overrides

        public override string ToString()
        {
            // A path made by Empty() has no endpoints, so this falls back to the default type
            // name.
            if (Start == null || End == null) return base.ToString();

            return $"{Start} - {End}";
        }

        #endregion
        #region IDisposable Implementation

        /// <summary>
        /// Disposes Start and then End, and nulls each so a second Dispose call skips them, before
        /// the base releases its own state.
        /// </summary>
        public override void Dispose()
        {
            Start?.Dispose();
            Start = null;

            End?.Dispose();
            End = null;

            base.Dispose();
        }

        #endregion

        /// <summary>
        /// Creates a path with null Start and End, which ToString and Dispose both handle.
        /// </summary>
        public static ConnectingPath Empty() => new ConnectingPath();
    }

    [Serializable]
    public class ConnectingPathSameStartAndEndPointException : System.Exception
    {
        /// <summary>
        /// The message is fixed, so the exception does not say which task was used for both ends.
        /// </summary>
        public ConnectingPathSameStartAndEndPointException() : base("The Start and End provided for the connecting path are the same task.") { }
    }
}
