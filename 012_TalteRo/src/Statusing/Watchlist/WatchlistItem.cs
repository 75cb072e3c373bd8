/*
 * Represents one watched Microsoft Project task and tracks how far its current finish has moved
 * from an initial date read from a chosen field. An item is built either from a task and its
 * owning watchlist, or empty and then filled by setting UniqueID, whose change handler looks the
 * task up in the watchlist's project. Both paths resolve the initial-date field and then call
 * Refresh, which reads the current finish and works out the signed working-time delta and its
 * display string. Reset re-reads the initial date from another field, and Dispose unhooks the
 * handler and drops the task and parent references.
 */
using Exception = System.Exception;
using System;
using Prism.Mvvm;
using Prism.Events;
using Prism.Ioc;
using CyraVik.Common.Globalization;
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using Microsoft.Office.Interop.MSProject;

namespace TalteRo.Statusing.Watchlist
{
  public class WatchlistItem : BindableBase, IDisposable
  {
    /// <summary>
    /// Field the initial date was last read from, kept so that a later UniqueID change re-reads
    /// from the same field.
    /// </summary>
    private PjField _initialDateField;
    public SingularWatchlist Parent { get; private set; }
    public Task MSPTask { get; set; }
    private int _uniqueID;
    public int UniqueID
    {
      get { return _uniqueID; }
      set { this.SetProperty(ref _uniqueID, value); }
    }
    private string _name;
    public string Name
    {
      get { return _name; }
      private set { this.SetProperty(ref _name, value); }
    }
    private DateTime? _initialDate;
    public DateTime? InitialDate
    {
      get { return _initialDate; }
      private set { this.SetProperty(ref _initialDate, value); }
    }
    private DateTime? _currentDate;
    public DateTime? CurrentDate
    {
      get { return _currentDate; }
      private set { this.SetProperty(ref _currentDate, value); }
    }
    private string _initialDateDisplayString;
    public string InitialDateDisplayString
    {
      get { return _initialDateDisplayString; }
      set { this.SetProperty(ref _initialDateDisplayString, value); }
    }
    private string _currentDateDisplayString;
    public string CurrentDateDisplayString
    {
      get { return _currentDateDisplayString; }
      set { this.SetProperty(ref _currentDateDisplayString, value); }
    }
    private int _minutesDelta;
    public int MinutesDelta
    {
      get { return _minutesDelta; }
      private set { this.SetProperty(ref _minutesDelta, value); }
    }
    private string _deltaString;
    public string DeltaString
    {
      get { return _deltaString; }
      set { this.SetProperty(ref _deltaString, value); }
    }

    /// <summary>
    /// In the parameterless path the handler is attached first, so assigning UniqueID afterwards
    /// loads the task, name and dates from the project.
    /// </summary>
    public WatchlistItem()
    {
      this.PropertyChanged += WatchlistItem_PropertyChanged;
    }
    public WatchlistItem(Task t
      , SingularWatchlist parent)
    {
      this.Parent = parent;
      this.MSPTask = t;
      var helper = ContainerLocator.Container.Resolve<IMSPIntegratedProjectHelper>();
      this.UniqueID = helper.GetTaskUID(t);
      this.Name = t.Name;
      this.SetInitialDateVariables(parent.InitialDateField);
      this.Refresh();
      // Subscribed only after UniqueID is assigned above, so that assignment does not trigger a
      // second lookup through InitializeFromUID.
      this.PropertyChanged += WatchlistItem_PropertyChanged;
    }

    private void WatchlistItem_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
    {
      // Prism's SetProperty raises PropertyChanged only when the value changes, so reassigning the
      // same ID does not reload the task.
      if (e.PropertyName == nameof(this.UniqueID))
      {
        this.InitializeFromUID(this.UniqueID, this._initialDateField);
      }
    }
    private void InitializeFromUID(int uid
      , PjField initialDateField)
    {
      Project proj = GetWatchlistProject();


      // An ID not present in the project makes the lookup throw; the item then keeps no task and a
      // marker name, and Refresh shows NA.
      try
      {
        this.MSPTask = proj.Tasks.UniqueID[uid];
        this.Name = this.MSPTask.Name;
      }
      catch(Exception)
      {
        this.MSPTask = null;
        this.Name = "INVALID UNIQUE ID";
      }
      this.SetInitialDateVariables(initialDateField);
      this.Refresh();
    }



    /// <summary>
    /// Picks the project in this order: the parent watchlist's project, else that watchlist's own
    /// parent's project, else the application's active project.
    /// </summary>
    private Project GetWatchlistProject()
    {
      Project proj = null;
      if (this.Parent != null)
      {
        if (this.Parent.Project != null)
        {
          proj = this.Parent.Project;
        }
        else if (this.Parent.Parent != null)
        {
          proj = this.Parent.Parent.Project;
        }
      }
      if (proj == null)
      {
        proj = ContainerLocator.Container.Resolve<IMSPApp>().Application.Application.ActiveProject;
      }
      return proj;
    }

    /// <summary>
    /// Will refresh displayed date with the date value in the MSPTask currently set.
    /// </summary>
    public void Refresh()
    {
      if (MSPTask != null)
      {
        this.Name = MSPTask.Name;
        CurrentDate = (DateTime?)MSPTask.GetFieldValue(PjField.pjTaskFinish);
        CurrentDateDisplayString = MSPTask.GetField(PjField.pjTaskFinish);
        // A delta is computed only when both dates exist, because the initial field may hold no
        // date (see SetInitialDateVariables).
        if(InitialDate is DateTime && CurrentDate is DateTime)
        {
          var application = this.MSPTask.GetApplication();
          var taskCalendar = this.MSPTask.TaskCalendar();
          // A finish later than the initial date gives a negative delta. DateDifference counts
          // working minutes on the task calendar, so a current finish 480 working minutes after
          // the initial date gives MinutesDelta -480, and 480 minutes before it gives +480.
          if ((DateTime)CurrentDate > (DateTime)InitialDate)
          {
            MinutesDelta = -application.DateDifference(InitialDate, CurrentDate, taskCalendar);
          }
          else
          {
            MinutesDelta = application.DateDifference(CurrentDate, InitialDate, taskCalendar);
          }
          // The delta is formatted in the unit of the task's duration text, so a task whose
          // duration is shown in days gets its delta in days.
          PjFormatUnit unit = MSPDurationUtilities.GetDurationUnitType(MSPTask.GetField(PjField.pjTaskDuration));
          DeltaString = MSPDurationUtilities.ConvertDurationMinutesToDurationString(MinutesDelta, unit, this.MSPTask.ProjectObject());
        }
        else
        {
          MinutesDelta = 0;
          DeltaString = "NA";
        }

      }
      else
      {
        this.CurrentDate = null;
        this.CurrentDateDisplayString = "NA";
        this.DeltaString = "NA";
      }

    }
    public void Reset(PjField initialDateField)
    {
      this.SetInitialDateVariables(initialDateField);
      this.Refresh();
    }
    private void SetInitialDateVariables(PjField initialDateField)
    {
      // The enum's zero value means no field was chosen, as with the parameterless constructor, so
      // the finish field is used instead.
      if (initialDateField == default(PjField))
      {
        initialDateField = PjField.pjTaskFinish;
      }
      if (this.MSPTask != null)
      {
        if (this.MSPTask.HasDate(initialDateField))
        {
          this.InitialDate = (DateTime?)MSPTask.GetFieldValue(initialDateField);
          this.InitialDateDisplayString = MSPTask.GetField(initialDateField);
        }
        else
        {
          this.InitialDate = null;
          this.InitialDateDisplayString = "NA";
        }

      }
      else
      {
        this.InitialDate = null;
        this.InitialDateDisplayString = "NA";
      }
      this._initialDateField = initialDateField;
    }

    public void Dispose()
    {
      // Unhooks the UniqueID handler and releases the parent and task references; the display
      // strings and delta keep their last values.
      this.PropertyChanged -= WatchlistItem_PropertyChanged;
      this.Parent = null;
      this.MSPTask = null;
      this.InitialDate = null;
      this.CurrentDate = null;
    }

    public static WatchlistItem FromTask(Task t
      , SingularWatchlist parent)
    {
      return new WatchlistItem(t, parent);
    }
  }
}
