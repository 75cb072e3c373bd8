/*
 * Backs an options page for a dependency path tool and is generic over the settings type it edits.
 * The constructor fills lists of task tables, Gantt or sheet views, and duration or number task
 * fields from both the global set and the active project. It then restores the saved table, view
 * and trace-log choices against those lists and reads two group-expanded flags from the registry
 * under the settings' path. When the settings switch to another project, the same lists reload.
 * Dispose is subscribed to the matching tool-closed event and detaches the handlers.
 */
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Prism.Events;
using Prism.Regions;
using CyraVik.Common.FileServices;
using CyraVik.Common.Registry;
using TalteRo.DependencyAnalysis;
using TalteRo.DependencyAnalysis.DirectionalPath;
using MibeTra.Events;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;

namespace MibeTra.ViewModels
{
  public abstract partial class DependencyPathToolOptionsViewModelBase<T> : MSProjectViewModelBase, INavigationAware
    where T : DependencyPathToolSettings
  {
    /// <summary>
    /// The settings being edited; their RegistryPath, project and saved choices drive every load
    /// below.
    /// </summary>
    public T PathSettings
    {
      get
      {
        return _pathSettings;
      }
      set
      {
        SetProperty(ref _pathSettings, value);
      }
    }

    

    public ObservableCollection<string> OutputTables
    {
      get
      {
        return _outputTables;
      }
      set
      {
        SetProperty(ref _outputTables, value);
      }
    }

    public ObservableCollection<string> OutputViews
    {
      get
      {
        return _outputViews;
      }
      set
      {
        SetProperty(ref _outputViews, value);
      }
    }

    public ObservableCollection<IMSPField> DrivingSlackFields
    {
      get
      {
        return _drivingSlackFields;
      }
      set
      {
        SetProperty(ref _drivingSlackFields, value);
      }
    }

    public ObservableCollection<IMSPField> TraceLogFields
    {
      get
      {
        return _traceLogFields;
      }
      set
      {
        SetProperty(ref _traceLogFields, value);
      }
    }

    /// <summary>
    /// Matched to TraceLogFields by field constant. Changes are copied to
    /// PathSettings.TraceLogField by the PropertyChanged handler.
    /// </summary>
    public IMSPField SelectedTraceLogField
    {
      get
      {
        return _selectedTraceLogField;
      }
      set
      {
        SetProperty(ref _selectedTraceLogField, value);
      }
    }

    /// <summary>
    /// Written to the registry on change by the PropertyChanged handler and restored by
    /// GetRegistrySettings.
    /// </summary>
    public bool IsOutputGroupExpanded
    {
      get
      {
        return _isOutputGroupExpanded;
      }
      set
      {
        SetProperty(ref _isOutputGroupExpanded, value);
      }
    }

    public bool IsLoggingGroupExpanded
    {
      get
      {
        return _isLoggingGroupExpanded;
      }
      set
      {
        SetProperty(ref _isLoggingGroupExpanded, value);
      }
    }

    /// <summary>
    /// This and the next four properties hold paths that FileHelper.FindImageFile returns for the
    /// page's illustration images.
    /// </summary>
    public string NonSeparatedParallelPathsImage
    {
      get
      {
        return _nonSeparatedParallelPathsImage;
      }
      set
      {
        SetProperty(ref _nonSeparatedParallelPathsImage, value);
      }
    }

    public string SeparatedParallelPathsImage
    {
      get
      {
        return _separatedParallelPathsImage;
      }
      set
      {
        SetProperty(ref _separatedParallelPathsImage, value);
      }
    }

    public string WaterfallPathImage
    {
      get
      {
        return _waterfallPathImage;
      }
      set
      {
        SetProperty(ref _waterfallPathImage, value);
      }
    }

    public string SummariesPathImage
    {
      get
      {
        return _summariesPathImage;
      }
      set
      {
        SetProperty(ref _summariesPathImage, value);
      }
    }

    public string PathAnalysisTabImage
    {
      get
      {
        return _pathAnalysisTabImage;
      }
      set
      {
        SetProperty(ref _pathAnalysisTabImage, value);
      }
    }

    //CONSTRUCTOR///////////////////////////////////////////////////////
    public DependencyPathToolOptionsViewModelBase(IMSPHelper mspHelper, IEventAggregator ea,
      T pathSettings) : base(mspHelper)
    {

      // The collections exist before any load, because the loads Clear and AddRange into them
      // rather than replacing them.
      _outputTables = new ObservableCollection<string>();
      _outputViews = new ObservableCollection<string>();
      _drivingSlackFields = new ObservableCollection<IMSPField>();
      _traceLogFields = new ObservableCollection<IMSPField>();

      Title = "Path Options";
      PathSettings = pathSettings;
      // The settings are bound to the active project before the loads below, which also read the
      // active project.
      PathSettings.SetProject(_mspHelper.Application.ActiveProject);

      NonSeparatedParallelPathsImage = FileHelper.FindImageFile("NonSeparatedParallelPathsImage");
      SeparatedParallelPathsImage = FileHelper.FindImageFile("SeparatedParallelPathsImage");
      WaterfallPathImage = FileHelper.FindImageFile("WaterfallPathImage");
      SummariesPathImage = FileHelper.FindImageFile("SummariesPathImage");
      PathAnalysisTabImage = FileHelper.FindImageFile("PathAnalysisTabImage");

      _ea = ea;
      // This is an exact type test: DirectionalPathSettings listens for the directional tool's
      // close event, and any other settings type, including a subclass of DirectionalPathSettings,
      // listens for the connecting tool's event. Dispose repeats the same test to unsubscribe.
      if (PathSettings.GetType() == typeof(DirectionalPathSettings))
      {
        _ea.GetEvent<DirectionalPathToolClosedEvent>().Subscribe(Dispose);
      }
      else
      {
        _ea.GetEvent<ConnectingPathToolClosedEvent>().Subscribe(Dispose);
      }

      LoadOutputViews();
      LoadOutputTables();
      LoadLogFieldCollections();
      // Null when no loaded field has the saved constant.
      SelectedTraceLogField = TraceLogFields.FirstOrDefault(f => PathSettings.TraceLogField == f.FieldConstant);

      // SetRegistrySettings runs first, passing false for each key; GetRegistrySettings then reads
      // the keys, also defaulting to false.
      SetRegistrySettings();
      GetRegistrySettings();

      // Subscribed last, so the SetProject call earlier in the constructor does not trigger a
      // reload before the collections are filled.
      PathSettings.AfterProjectSet += PathSettings_AfterProjectSet;
    }

    /// <summary>
    /// Repeats the constructor's loads. A saved table, view or trace-log field survives only if the
    /// new project offers it.
    /// </summary>
    protected virtual void PathSettings_AfterProjectSet(object sender, EventArgs e)
    {
      LoadOutputViews();
      LoadOutputTables();
      LoadLogFieldCollections();
      SelectedTraceLogField = TraceLogFields.FirstOrDefault(f => PathSettings.TraceLogField == f.FieldConstant);
    }

    protected virtual void DependencyPathOptionsViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
    {
      // Reads the property's current value by reflection and stores it using the property name as
      // the registry value name, matching the keys SetRegistrySettings creates.
      if (e.PropertyName == "IsOutputGroupExpanded" || e.PropertyName == "IsLoggingGroupExpanded")
      {
        RegistryHelper.SaveRegistryKeyValue(PathSettings.RegistryPath, e.PropertyName,
          (bool)GetType().GetProperty(e.PropertyName).GetValue(this));
      }
      if (e.PropertyName == "SelectedTraceLogField")
      {
        // Keeps the settings' stored field constant in step with the selection.
        PathSettings.TraceLogField = SelectedTraceLogField.FieldConstant;
      }
    }

    protected virtual void SetRegistrySettings()
    {
      RegistryHelper.CreateRegistryKey(PathSettings.RegistryPath, "IsOutputGroupExpanded", false);
      RegistryHelper.CreateRegistryKey(PathSettings.RegistryPath, "IsLoggingGroupExpanded", false);
    }

    protected virtual void GetRegistrySettings()
    {
      IsOutputGroupExpanded = RegistryHelper.GetRegistryKeyValue<bool>(PathSettings.RegistryPath, "IsOutputGroupExpanded", false);
      IsLoggingGroupExpanded = RegistryHelper.GetRegistryKeyValue<bool>(PathSettings.RegistryPath, "IsLoggingGroupExpanded", false);
    }

    protected void LoadOutputTables()
    {
      // The saved name is kept only if it appears in the reloaded list and otherwise becomes null.
      // For example, a saved "Entry" stays if some global or project table is named "Entry".
      string savedOutputTable = PathSettings.OutputTable;

      OutputTables.Clear();
      var tbls = new List<string>();
      AddTablesToList(tbls, _mspHelper.Application.GlobalTaskTables);
      AddTablesToList(tbls, _mspHelper.Application.ActiveProject.TaskTables);
      // A table defined both globally and in the project appears once. Distinct keeps first
      // occurrences, so global tables come first, followed by project-only ones.
      tbls = tbls.Distinct().ToList();

      OutputTables.AddRange(tbls);

      PathSettings.OutputTable = OutputTables.FirstOrDefault(s => s == savedOutputTable);
    }
    /// <summary>
    /// Collects table names only; duplicates are removed by the caller.
    /// </summary>
    private void AddTablesToList(List<string> tbls, Microsoft.Office.Interop.MSProject.Tables ts)
    {
      foreach (Microsoft.Office.Interop.MSProject.Table t in ts)
      {
        tbls.Add(t.Name);
      }
    }

    protected void LoadOutputViews()
    {
      // Handled the same way as tables: the saved view is kept only if the reloaded list contains
      // it, and otherwise becomes null.
      string savedOutputView = PathSettings.OutputView;

      OutputViews.Clear();
      var views = new List<string>();
      AddViewsToList(views, _mspHelper.Application.GlobalViews);
      AddViewsToList(views, _mspHelper.Application.ActiveProject.Views);
      views = views.Distinct().ToList();

      OutputViews.AddRange(views);
      PathSettings.OutputView = OutputViews.FirstOrDefault(s => s == savedOutputView);
    }

    private void AddViewsToList(List<string> views, Microsoft.Office.Interop.MSProject.Views vs)
    {
      // Views with these names are skipped even when their screen qualifies.
      var excludedViews = new List<string>() { "Sprint Planning Sheet", "Current Sprint Sheet", "Backlog Sheet", "Task Board Sheet" };
      foreach (Microsoft.Office.Interop.MSProject.View v in vs)
      {
        Microsoft.Office.Interop.MSProject.View topView;
        // A combination view is judged by its top pane, and a COM error while reading that pane
        // skips the view.
        if (v is Microsoft.Office.Interop.MSProject.ViewCombination)
        {
          try
          {
            topView = ((Microsoft.Office.Interop.MSProject.ViewCombination)v).TopView;
          }
          catch (System.Runtime.InteropServices.COMException)
          {
            continue;
          }
        }
        else
        {
          topView = v;
        }

        // Only Gantt and task sheet screens qualify. The name added is that of v, so a combination
        // view is listed under its own name rather than its top pane's.
        if (topView.Screen == Microsoft.Office.Interop.MSProject.PjViewScreen.pjGantt || topView.Screen == Microsoft.Office.Interop.MSProject.PjViewScreen.pjTaskSheet)
        {
          if (!excludedViews.Contains(v.Name))
          {
            views.Add(v.Name);
          }
        }
      }
    }

    protected virtual void LoadLogFieldCollections()
    {
      // Cleared on each call so that repeated loads do not duplicate entries.
      DrivingSlackFields.Clear();
      TraceLogFields.Clear();

      DrivingSlackFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Duration, Microsoft.Office.Interop.MSProject.PjFieldType.pjTask));
      // Number fields go into both lists. DrivingSlackFields ends up with duration fields followed
      // by number fields, while TraceLogFields holds number fields only.
      var logFields = _mspHelper.Fields.GetMSPFields(MSPFieldDataType.Number, Microsoft.Office.Interop.MSProject.PjFieldType.pjTask);
      DrivingSlackFields.AddRange(logFields);
      TraceLogFields.AddRange(logFields);
    }
    ////////////////////////////////////////////////////////////////////

    public bool IsNavigationTarget(NavigationContext navigationContext)
    {
      // Returning true makes navigation reuse this instance for its view.
      return true;
    }

    public void OnNavigatedFrom(NavigationContext navigationContext)
    {
    }

    public void OnNavigatedTo(NavigationContext navigationContext)
    {
      
    }

    public virtual void Dispose()
    {
      // Uses the same exact type test as the constructor, so the event it subscribed to is the one
      // unsubscribed.
      PropertyChanged -= DependencyPathOptionsViewModel_PropertyChanged;
      if (PathSettings.GetType() == typeof(DirectionalPathSettings))
      {
        _ea.GetEvent<DirectionalPathToolClosedEvent>().Unsubscribe(Dispose);
      }
      else
      {
        _ea.GetEvent<ConnectingPathToolClosedEvent>().Unsubscribe(Dispose);
      }

      if (PathSettings != null)
      {
        PathSettings.AfterProjectSet -= PathSettings_AfterProjectSet;
        // SetProperty raises PropertyChanged for PathSettings as it becomes null.
        PathSettings = null;
      }

    }

  }
}
