/*
 * Wraps a Microsoft Project TaskDependency as a bindable row, copying its link type, lag, end
 * tasks and their IDs and UIDs when built, and writes user edits back to Project through
 * ChangeDependency. Setters raise PropertyChanged only while AllowUIChanges is true. A handler on
 * that event records whether a UID or an ID was edited last, and GetDependencyTaskToLink uses that
 * record to choose between two candidate tasks. ChangeDependency creates links for a blank row,
 * relinks ends whose UID changed, or otherwise updates type and lag in place. The batch factories
 * skip items whose ends cannot be resolved and swallow COM errors.
 */
using Exception = System.Exception;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Models;
using MSProjectUtilities.MultiProject;
using Prism.Events;
using Prism.Mvvm;
using CyraVik.Common.ProgressIndication;
using MibeTra.Converters;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using CyraVik.WPF.Extended.BRASATECDataGridModels;
using MSProjectUtilities.Events;

namespace MibeTra.Models
{
    public class MSPTaskDependency : BindableBase, IDisposable, IStrikeable
    {
        #region Fields
        /// <summary>
        /// While false, every setter stores silently without raising PropertyChanged, so bindings
        /// and the identifier tracking below see nothing. It starts false, so all assignments made
        /// in the constructors are silent.
        /// </summary>
        public bool AllowUIChanges = false;
        string _fromUID;
        string _fromID;
        string _toUID;
        string _toID;
        MSPTaskLinkType _type;
        bool _isChecked = true;
        string _formattedLag;
        int _lag;
        /// <summary>
        /// Updated only by MSPTaskDependency_PropertyChanged. It therefore changes only for edits
        /// made while AllowUIChanges is true; otherwise it keeps its old value (initially UID).
        /// </summary>
        MSPIdentifier _lastIdentifierEdited = MSPIdentifier.UID;
        string _drivingSlack;
        string _additionalField1Value;
        string _additionalField2Value;
        string _additionalField3Value;
        string _additionalField4Value;
        string _additionalField5Value;
        bool _strike;
        #endregion Fields

        #region Properties

        /// <summary>
        /// The identifiers are kept as strings so the row can hold blank or partly typed input.
        /// They are parsed with int.TryParse only when a link is made.
        /// </summary>
        public string FromUID { get { return _fromUID; } set { SetProperty(ref _fromUID, value); } }
        public string FromID { get { return _fromID; } set { SetProperty(ref _fromID, value); } }
        public string ToUID { get { return _toUID; } set { SetProperty(ref _toUID, value); } }
        public string ToID { get { return _toID; } set { SetProperty(ref _toID, value); } }
        public MSPTaskLinkType Type { get { return _type; } set { SetProperty(ref _type, value); } }
        public string FormattedLag { get { return _formattedLag; } set { SetProperty(ref _formattedLag, value); } }
        public int Lag { get { return _lag; } set { SetProperty(ref _lag, value); } }
        public bool IsChecked { get { return _isChecked; } set { SetProperty(ref _isChecked, value); } }
        public string DrivingSlack { get { return _drivingSlack; } set { SetProperty(ref _drivingSlack, value); } }
        public string AdditionalField1Value { get { return _additionalField1Value; } set { SetProperty(ref _additionalField1Value, value); } }
        public string AdditionalField2Value { get { return _additionalField2Value; } set { SetProperty(ref _additionalField2Value, value); } }
        public string AdditionalField3Value { get { return _additionalField3Value; } set { SetProperty(ref _additionalField3Value, value); } }
        public string AdditionalField4Value { get { return _additionalField4Value; } set { SetProperty(ref _additionalField4Value, value); } }
        public string AdditionalField5Value { get { return _additionalField5Value; } set { SetProperty(ref _additionalField5Value, value); } }
        public bool Strike { get { return _strike; } set { SetProperty(ref _strike, value); } }
        /// <summary>
        /// Null for a blank row made by the parameterless constructor. ChangeDependency uses this
        /// to choose between creating links and editing the existing one.
        /// </summary>
        public TaskDependency Dependency { get; private set; }
        /// <summary>
        /// Set only by the TaskDependency constructor; it stays 0 on a blank row.
        /// </summary>
        public int DrivingSlackMinutes { get; }
        /// <summary>
        /// These may hold the task resolved through the integrated-project helper instead of the
        /// link's own external placeholder task.
        /// </summary>
        public Task From { get; private set; }
        public string FromName { get; private set; }
        public Task To { get; private set; }
        public string ToName { get; private set; }

        #endregion Properties

        #region Constructors

        /// <summary>
        /// Silent branch: the value is stored and true is returned even when it did not change. No
        /// notification is raised, so the handler that tracks the last edited identifier does not
        /// run.
        /// </summary>
        protected override bool SetProperty<T>(ref T storage, T value, [CallerMemberName] string propertyName = null)
        {
            if (AllowUIChanges)
            {
                return base.SetProperty(ref storage, value, propertyName);
            }
            else
            {
                storage = value;
                return true;
            }
        }

        /// <summary>
        /// Fills the row from a live Project dependency. Because AllowUIChanges is still false,
        /// none of these assignments raise PropertyChanged.
        /// </summary>
        public MSPTaskDependency(TaskDependency taskDependency, IMSPIntegratedProjectHelper integratedProjectHelper = null)
        {
            if (taskDependency == null) { throw new ArgumentNullException(nameof(taskDependency)); }

            Dependency = taskDependency;
            // The cast relies on MSPTaskLinkType sharing numeric values with Project's link type;
            // TryUpdateDependencyType casts back the same way. The lag cast to int drops any
            // fraction.
            Type = (MSPTaskLinkType)taskDependency.Type;
            Lag = (int)taskDependency.Lag;
            FormattedLag = LagToFormattedLag(Lag);

            DrivingSlackMinutes = MSPDependencyUtilities.GetDrivingSlack(taskDependency, true);

            // With no helper, this is false, so external tasks are kept as they are.
            bool subProjectsExist = integratedProjectHelper?.MSPSubProjects.Any() ?? false;

            From = GetDependencySourceTask(taskDependency.From, taskDependency, true, integratedProjectHelper, subProjectsExist);
            To = GetDependencySourceTask(taskDependency.To, taskDependency, false, integratedProjectHelper, subProjectsExist);

            // An end that cannot be resolved leaves its name, ID and UID null. The batch factories
            // drop such rows.
            if (From != null)
            {
                FromName = From.Name;
                FromID = From.ID.ToString();
                FromUID = GetTaskUID(From, integratedProjectHelper);
            }
            if (To != null)
            {
                ToName = To.Name;
                ToID = To.ID.ToString();
                ToUID = GetTaskUID(To, integratedProjectHelper);
                // The converter receives the whole object, so it runs last, once the From and To
                // values are filled in. It is skipped when To is null, which leaves DrivingSlack
                // null.
                DrivingSlack = MSPDrivingSlackConverter.Convert(this);
            }
            this.PropertyChanged += MSPTaskDependency_PropertyChanged;
        }

        /// <summary>
        /// Builds a blank row for a new dependency. With Dependency null, ChangeDependency takes
        /// the create path. FromID and ToID stay null, and the link type defaults to
        /// finish-to-start with zero lag.
        /// </summary>
        public MSPTaskDependency()
        {
            Dependency = null;
            From = null;
            To = null;
            FromUID = string.Empty;
            ToUID = string.Empty;
            Type = MSPTaskLinkType.pjFinishToStart;
            Lag = 0;
            FormattedLag = LagToFormattedLag(Lag);

            this.PropertyChanged += MSPTaskDependency_PropertyChanged;
        }

        /// <summary>
        /// Editing either UID makes UID the preferred identifier; editing either ID makes ID
        /// preferred. The most recent edit wins.
        /// </summary>
        private void MSPTaskDependency_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(FromUID) ||
                e.PropertyName == nameof(ToUID))
            {
                _lastIdentifierEdited = MSPIdentifier.UID;
            }
            if (e.PropertyName == nameof(FromID) ||
                e.PropertyName == nameof(ToID))
            {
                _lastIdentifierEdited = MSPIdentifier.ID;
            }
        }
        #endregion

        /// <summary>
        /// An external placeholder is swapped for the helper's resolved task only when subprojects
        /// exist and a helper is given. Otherwise the task is returned unchanged; null input gives
        /// null.
        /// </summary>
        private Task GetDependencySourceTask(
            Task task,
            TaskDependency taskDependency,
            bool isFrom,
            IMSPIntegratedProjectHelper integratedProjectHelper,
            bool hasSubProjects)
        {
            if (task == null) { return null; }

            if (task.ExternalTask && hasSubProjects && integratedProjectHelper != null)
            {
                return integratedProjectHelper.GetExternalDependencySourceTask(taskDependency, isFrom);
            }
            return task;
        }

        /// <summary>
        /// The helper's UID takes precedence when a helper is present; otherwise the task's own
        /// UniqueID is used.
        /// </summary>
        private string GetTaskUID(Task task, IMSPIntegratedProjectHelper integratedProjectHelper)
        {
            if (integratedProjectHelper != null)
            {
                return integratedProjectHelper.GetTaskUID(task).ToString();
            }
            return task.UniqueID.ToString();
        }

        /// <summary>
        /// A new converter is made on each call, and this instance is passed as the converter
        /// parameter.
        /// </summary>
        public string LagToFormattedLag(int lag)
        {
            MSPDependencyFormattedLagConverter converter = new MSPDependencyFormattedLagConverter();
            return (string)converter.Convert(lag, null, this, CultureInfo.CurrentCulture);
        }

        public static MSPTaskDependency FromMSPTaskDependency(TaskDependency taskDependency, IMSPIntegratedProjectHelper integratedProjectHelper = null)
        {
            return new MSPTaskDependency(taskDependency, integratedProjectHelper);
        }

        /// <summary>
        /// TaskDependencies is a 1-based COM collection, so i runs from 1 to Count. The factory
        /// returns a list, or an empty sequence for null or empty input.
        /// </summary>
        public static IEnumerable<MSPTaskDependency> FromMSPTaskDependencies(
            TaskDependencies taskDependencies, 
            IMSPIntegratedProjectHelper integratedProjectHelper = null,
            bool incrementProgress = false,
            IProgressKeeper pk = null)
        {
            if (taskDependencies == null || taskDependencies.Count == 0) { return Enumerable.Empty<MSPTaskDependency>(); }
            
            int dependCount = taskDependencies.Count;
            List<MSPTaskDependency> oList = new List<MSPTaskDependency>(dependCount);
            for (int i = 1; i <= dependCount; i++)
            {
                try
                {
                    MSPTaskDependency mspTaskDependency = FromMSPTaskDependency(taskDependencies[i], integratedProjectHelper);
                    if (mspTaskDependency?.From != null &&
                        mspTaskDependency.To != null)
                    { 
                        oList.Add(mspTaskDependency);
                    }
                    // The progress keeper gets 10 for every 10 items, and the remainder is not
                    // reported. For 25 dependencies it receives 20.
                    if (incrementProgress && i % 10 == 0 && pk != null)
                    {
                        pk.IncrementProgressValue(10, "");
                    }
                }
                catch (COMException)
                { 
                    //dependency task may no longer exist => do nothing
                }
            }
            return oList;
        }

        /// <summary>
        /// The array is indexed with i - 1 so the counter keeps the same 1-based rhythm as the COM
        /// overload.
        /// </summary>
        public static IEnumerable<MSPTaskDependency> FromMSPTaskDependencies(
            TaskDependency[] taskDependencies,
            IMSPIntegratedProjectHelper integratedProjectHelper = null,
            bool incrementProgress = false,
            IProgressKeeper pk = null)
        {
            if (taskDependencies == null || taskDependencies.Length == 0) { return Enumerable.Empty<MSPTaskDependency>(); }

            int dependCount = taskDependencies.Length;
            List<MSPTaskDependency> oList = new List<MSPTaskDependency>(dependCount);
            for (int i = 1; i <= dependCount; i++)
            {
                try
                {
                    MSPTaskDependency mspTaskDependency = FromMSPTaskDependency(taskDependencies[i - 1], integratedProjectHelper);
                    if (mspTaskDependency?.From != null &&
                        mspTaskDependency.To != null)
                    {
                        oList.Add(mspTaskDependency);
                    }
                    // This overload adds 1 for every 10 items. For 25 dependencies the keeper
                    // receives 2.
                    if (incrementProgress && i % 10 == 0 && pk != null)
                    {
                        pk.IncrementProgressValue(1, "");
                    }
                }
                catch (COMException)
                {
                    //dependency task may no longer exist => do nothing
                }
            }
            return oList;
        }

        private bool AddOrEditPredecessorTask(
            IMSPIntegratedProjectHelper mph,
            IEventAggregator ea = null
            )
        {
            return AddOrReplaceDependencyTask(true, mph, ea);
        }

        private bool AddOrEditSuccessorTask(
            IMSPIntegratedProjectHelper mph,
            IEventAggregator ea = null
            )
        {
            return AddOrReplaceDependencyTask(false, mph, ea);
        }

        /// <summary>
        /// Replaces one end of the link. The task from MSPTaskUtilities.GetCurrentlySelectedTask is
        /// the other end, and the end to link comes from the edited identifiers. Returns false when
        /// there is no such task, no target can be resolved, unlinking fails, or linking fails.
        /// </summary>
        private bool AddOrReplaceDependencyTask(
            bool predecessor,
            IMSPIntegratedProjectHelper mph,
            IEventAggregator ea = null
            )
        {
            Task t = MSPTaskUtilities.GetCurrentlySelectedTask();
            if (t == null)
            {
                return false;
            }

            Task curDependTask = GetDependencyTaskToLink(predecessor, t);
            if (curDependTask == null)
            {
                return false;
            }

            // The old link is removed before the new one is made. If linking then fails, the old
            // link is relinked with its previous type and lag, unless it was an external placeholder.
            Task oldDependTask = null;
            // These defaults only matter when Dependency is null. In that case oldDependTask stays
            // null and no relink is attempted.
            MSPTaskLinkType oldType = Type;
            string oldLag = FormattedLag;
            if (Dependency != null)
            {
                oldDependTask = predecessor ? Dependency.From : Dependency.To;
                if (oldDependTask != null && oldDependTask.ExternalTask == true) { oldDependTask = null; }
                oldType = (MSPTaskLinkType)Dependency.Type;
                oldLag = LagToFormattedLag((int)Dependency.Lag);
            }

            // If removing the old link fails, nothing new is linked.
            if (!UnlinkDependency(predecessor, t)) { return false; }

            bool successFlag = true;

            try
            {
                if (predecessor)
                {
                    // The user-edited Type and FormattedLag are applied with the new link, which
                    // is why ChangeDependency skips the separate type and lag updates after a
                    // relink.
                    t.LinkPredecessors(curDependTask, Type, FormattedLag);
                }
                else
                {
                    t.LinkSuccessors(curDependTask, Type, FormattedLag);
                }
            }
            catch (Exception)
            {
                // A failed relink is ignored, so the method returns false whether or not the old
                // link came back.
                successFlag = false; 
                if (oldDependTask != null)
                {
                    try
                    {
                        if (predecessor)
                        {
                            t.LinkPredecessors(oldDependTask, oldType, oldLag);
                        }
                        else
                        {
                            t.LinkSuccessors(oldDependTask, oldType, oldLag);
                        }
                    }
                    catch (Exception)
                    {
                    }
                }
            }

            if (successFlag)
            {
                //We want to attempt to keep the UID as the prime identifier as it will remain valid throughout the life of the project
                if (predecessor)
                {
                    // A UID is filled in only when it is blank. For example, a row typed with
                    // FromID 12 and no FromUID gets the UID of task 12 here. On success,
                    // Dependency, From and To keep the values they held before.
                    if (string.IsNullOrWhiteSpace(FromUID))
                    {
                        FromUID = mph.GetTaskUID(curDependTask).ToString();
                    }
                        
                }
                else
                {
                    if (string.IsNullOrWhiteSpace(ToUID))
                    {
                        ToUID = mph.GetTaskUID(curDependTask).ToString();
                    }
                }

                //If project has subprojects the message service chain will break.  will not publish the event
                if (t.GetApplication().ActiveProject.Subprojects.Count == 0)
                {
                    // The model describes the new link for subscribers, with the direction set
                    // from the predecessor flag.
                    AddedDependencyModel addedDependencyModel = new AddedDependencyModel()
                    {
                        MainTask = t,
                        DependencyTask = curDependTask,
                        DependencyType = (PjTaskLinkType)this.Type,
                        LagString = this.FormattedLag,
                    };

                    if (predecessor)
                    {
                        addedDependencyModel.DependencyCategory = MSPDependencyDirection.Predecessor;
                    }
                    else
                    {
                        addedDependencyModel.DependencyCategory = MSPDependencyDirection.Successor;
                    }

                    // No event is published when no aggregator is given.
                    ea?.GetEvent<DepenedencyAddedViaCodeEvent>().Publish(addedDependencyModel);
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Resolves the task to link from the ID (via the parent's project) and the UID (via the
        /// application's active project). A lookup that fails to parse or throws gives null.
        /// </summary>
        private Task GetDependencyTaskToLink(bool predecessor, Task parent)
        {
            string uid;
            string id;
            if (predecessor)
            {
                uid = FromUID;
                id = FromID;
            }
            else
            {
                uid = ToUID;
                id = ToID;
            }

            Task task1 = null;
            Task task2 = null;

            Application app = parent.GetApplication();

            int intId;
            // The ID lookup and the UID lookup can search different project objects: the parent's
            // project and the active project.
            if (int.TryParse(id, out intId))
            {
                try
                {
                    task1 = parent
                        .ProjectObject()
                        .Tasks[intId];
                }
                catch (Exception)
                {
                    task1 = null;
                }
            }

            int intUid;
            if (int.TryParse(uid, out intUid))
            {
                try
                {
                    task2 = app.ActiveProject.Tasks.UniqueID[intUid];
                }
                catch (Exception)
                {
                    task2 = null;
                }
            }

            // The caller treats null as failure and leaves the existing link untouched.
            if (task1 == null && task2 == null) { return null; }
            Task curDependTask = null;

            // When only one identifier resolves, it is used regardless of which was edited last
            // and without the already-linked check.
            if (task1 == null && task2 != null)
            {
                curDependTask = task2;
            }
            else if (task1 != null && task2 == null)
            {
                curDependTask = task1;
            }
            else
            {
                // When both identifiers resolve, only the last edited one is considered, and it
                // must differ from the currently linked end. Example: FromID changed to 12 while
                // FromUID still names the linked task. ID was edited last, task 12 is not From, so
                // task 12 is chosen. If UID was edited last but still names From, the result is
                // null.
                Task takenDependTask = null; //this is the task that already has a link to prevent linking it twice.
                if (predecessor)
                {
                    takenDependTask = From;
                }
                else
                {
                    takenDependTask = To;
                }

                if (_lastIdentifierEdited == MSPIdentifier.UID && task2 != null && !task2.Equals(takenDependTask))
                {
                    curDependTask = task2;
                }
                else if (_lastIdentifierEdited == MSPIdentifier.ID && task1 != null && !task1.Equals(takenDependTask))
                {
                    curDependTask = task1;
                }
                else
                {
                    curDependTask = null;
                }
            }          

            return curDependTask;
        }

        //Returns true if UnlinkDependency is successfull
        private bool UnlinkDependency(bool predecessor, Task t)
        {
            // A row with no dependency, or a missing end, has nothing to unlink, so it counts as
            // success.
            if (Dependency == null) { return true; }
            Task curDependTask = predecessor ? Dependency.From : Dependency.To;
            if (curDependTask == null) { return true; }
            try
            {
                if (curDependTask.ExternalTask == true)
                {
                    // An external placeholder end is deleted rather than unlinked, and the
                    // matching From or To is cleared.
                    curDependTask.Delete();
                    if (predecessor)
                    {
                        From = null;
                    }
                    else
                    {
                        To = null;
                    }
                    
                }
                else
                {
                    if (predecessor)
                    {
                        t.UnlinkPredecessors(curDependTask);
                    }
                    else
                    {
                        t.UnlinkSuccessors(curDependTask);
                    }
                }

            }
            catch(Exception)
            {
                // Any failure stops the caller before a new link is made.
                return false;
            }
            return true;
        }

        public void ChangeDependency(
            IMSPIntegratedProjectHelper mph,
            IEventAggregator ea = null)
        {
            //If the Dependency is null this is a new MSPTaskDependency and should create a new Dependency
            if (Dependency == null)
            {
                // Both ends may be linked in turn when both have an identifier. The results of the
                // two calls are ignored.
                if (!string.IsNullOrWhiteSpace(FromUID) || 
                    !string.IsNullOrWhiteSpace(FromID))
                {
                    AddOrEditPredecessorTask(mph, ea);
                }
                if (!string.IsNullOrWhiteSpace(ToUID) || 
                    !string.IsNullOrWhiteSpace(ToID))
                {
                    AddOrEditSuccessorTask(mph, ea);
                }
            }
            else
            {
                bool taskChanged = false;
                // Only UIDs are compared. An edit limited to FromID or ToID, with the UID
                // unchanged, does not relink and falls through to the type and lag update.
                string fromUID = mph.GetTaskUID(From).ToString();
                string toUID = mph.GetTaskUID(To).ToString();

                if (FromUID != fromUID)
                {
                    AddOrEditPredecessorTask(mph, ea);
                    taskChanged = true;
                }
                if (ToUID != toUID)
                {
                    AddOrEditSuccessorTask(mph, ea);
                    taskChanged = true;
                }

                //Only run these changes if the tasks did net get changed.
                if (!taskChanged)
                {
                    // These run only when no end was relinked, because a relink already applied
                    // Type and FormattedLag.
                    TryUpdateDependencyType();
                    TryUpdateDependencyLag();
                }

            }
        }

        /// <summary>
        /// The enums are compared by numeric value. A COM failure is ignored, which leaves
        /// Project's type unchanged while Type holds the edit.
        /// </summary>
        private void TryUpdateDependencyType()
        {
            try
            {
                if ((int)Dependency.Type != (int)Type)
                {
                    Dependency.Type = (PjTaskLinkType)Type;
                }
            }
            catch(COMException)
            {
                
            }
        }

        /// <summary>
        /// The live lag is formatted to text, and the edited text is passed through ConvertBack.
        /// The edit is written only when ConvertBack gives a non-blank result that differs,
        /// ignoring case. Edits that yield blank are skipped, and the text itself is assigned to
        /// Project.
        /// </summary>
        private void TryUpdateDependencyLag()
        {
            MSPDependencyFormattedLagConverter converter = new MSPDependencyFormattedLagConverter();
            string currentLag = (string)converter.Convert(Dependency.Lag, null, this, CultureInfo.CurrentCulture);
            string thisLag = converter.ConvertBack(FormattedLag, null, this, CultureInfo.CurrentCulture)?.ToString();
            if (!string.IsNullOrWhiteSpace(thisLag) && !currentLag.Equals(thisLag, StringComparison.OrdinalIgnoreCase))
            {
                try
                {
                    Dependency.Lag = FormattedLag;
                }
                catch (COMException)
                {

                }

            }
        }



        /// <summary>
        /// Only the references to Project objects are dropped, and the PropertyChanged handler
        /// stays attached. With Dependency null, a later ChangeDependency would take the create
        /// path.
        /// </summary>
        public void Dispose()
        {
            Dependency = null;
            From = null;
            To = null;
        }
    }
}
