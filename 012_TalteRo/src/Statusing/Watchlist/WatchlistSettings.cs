/*
 * Holds the user-wide watchlist defaults (startup dock position, calculation mode, how watches are
 * added, and initial-date field) and persists them in the registry. Construction runs in a fixed
 * order: create the registry path and keys with their defaults, read the stored values into the
 * properties, then hook the change handler. StartupDockPosition is written back as soon as it
 * changes, while the other three are written only by Save. GetSelectableDateFields supplies the
 * candidate fields for the initial date, and Clone builds a fresh instance and copies the current
 * values onto it.
 */
using System;
using System.Collections.Generic;
using Prism.Events;
using Prism.Mvvm;
using Prism.Ioc;
using CyraVik.Common;
using CyraVik.Common.Events;
using CyraVik.Common.Globalization;
using CyraVik.Common.Registry;
using TalteRo.Settings;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using IMSPField = MSProjectUtilities.Fields.IMSPField;
using Microsoft.Office.Interop.MSProject;

namespace TalteRo.Statusing.Watchlist
{
  public partial class WatchlistSettings : BindableBase, IWatchlistSettings, ITaskPaneSettings, IHasEvents, IDisposable
  {
    /// <summary>
    /// True while the PropertyChanged handler is attached; it guards HookupEvents and UnhookEvents
    /// so the subscription is neither doubled nor removed twice.
    /// </summary>
    public bool EventsHookedUp { get; private set; }

    private string _regPath;

    private const string REGISTRY_LOCATION = @"\Default Settings\Default Watchlist Settings";

    private TaskPaneDockPosition _startupDockPosition;
    public TaskPaneDockPosition StartupDockPosition
    {
      get { return _startupDockPosition; }
      set { this.SetProperty(ref _startupDockPosition, value); }
    }


    private AddWatchSelection _defaultWatchSelection;
    public AddWatchSelection DefaultWatchSelection
    {
      get { return _defaultWatchSelection; }
      set { this.SetProperty(ref _defaultWatchSelection, value); }
    }

    private PjField _defaultInitialDateField;
    public PjField DefaultInitialDateField
    {
      get { return _defaultInitialDateField; }
      set { this.SetProperty(ref _defaultInitialDateField, value); }
    }

    private ToolCalculationStatus _defaultCalculation;
    public ToolCalculationStatus DefaultCalculation
    {
      get { return _defaultCalculation; }
      set { this.SetProperty(ref _defaultCalculation, value); }
    }

    internal WatchlistSettings(IAldeTix brasatecApp
      , IMSPHelper mspHelper)
    {
      this._mspHelper = mspHelper;

      // Settings live under the application's base registry path with the fixed watchlist subkey
      // appended.
      this._regPath = $@"{brasatecApp.BaseRegistryPath}{WatchlistSettings.REGISTRY_LOCATION}";

      // Hooking events last matters: if the handler were attached before GetSettings, loading
      // StartupDockPosition would immediately write it back to the registry.
      this.SetupSettings();
      this.GetSettings();
      this.HookupEvents();
    }


    /// <summary>
    /// Will return a <see cref="List{T}"/> of <see cref="IMSPField"/> which contain end date fields
    /// </summary>
    /// <returns></returns>
    public List<IMSPField> GetSelectableDateFields()
    {
      // Finish and Deadline are placed first; the rest come from the helper's task date field list
      // and Baseline Finish, in the order they are added.
      List<IMSPField> fields = new List<IMSPField>()
      {
        this._mspHelper.Fields.GetMSPField(PjField.pjTaskFinish),
        this._mspHelper.Fields.GetMSPField(PjField.pjTaskDeadline)
      };
      fields.AddRange(this._mspHelper.Fields.GetMSPFields(MSPFieldDataType.Date, PjFieldType.pjTask));
      fields.Add(this._mspHelper.Fields.GetMSPField(PjField.pjTaskBaselineFinish));
      fields.AddRange(this._mspHelper.Fields.GetMSPFields(MSPFieldDataType.Date, PjFieldType.pjTask));
      return fields;
    }


    private void WatchlistSettings_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
    {
      switch (e.PropertyName)
      {
        case (nameof(this.StartupDockPosition)):
          RegistryHelper.SaveRegistryKeyValue(this._regPath, "StartupDockPosition", this.StartupDockPosition);
          break;
      }
    }


    private void SetupSettings()
    {
      this.SetupRegistryLevelSettings();
		this.SetupProjectLevelSettings();
	}
	private void SetupRegistryLevelSettings()
    {
      // Runs before any read, so each key has been created with its default (Left, Automatic,
      // SelectedItems, Finish) when GetRegistryLevelSettings reads it.
      RegistryHelper.CreateRegistryPath(this._regPath);
      RegistryHelper.CreateRegistryKey(this._regPath, "StartupDockPosition", TaskPaneDockPosition.Left);
      RegistryHelper.CreateRegistryKey(this._regPath, "DefaultCalculation", ToolCalculationStatus.Automatic);
      RegistryHelper.CreateRegistryKey(this._regPath, "DefaultWatchSelection", AddWatchSelection.SelectedItems);
      RegistryHelper.CreateRegistryKey(this._regPath, "DefaultInitialDateField", PjField.pjTaskFinish);
    }
    private void SetupProjectLevelSettings()
    {
    }
    private void GetSettings()
    {
      this.GetRegistryLevelSettings();
      this.GetProjectLevelSettings();
    }
    private void GetRegistryLevelSettings()
    {
      // Each value is read as an int and cast to its enum, with the same defaults passed as int
      // fallbacks.
      this.StartupDockPosition = (TaskPaneDockPosition)RegistryHelper.GetRegistryKeyValue<int>(this._regPath, "StartupDockPosition", (int)TaskPaneDockPosition.Left);
      this.DefaultCalculation = (ToolCalculationStatus)RegistryHelper.GetRegistryKeyValue<int>(this._regPath, "DefaultCalculation", (int)ToolCalculationStatus.Automatic);
      this.DefaultWatchSelection = (AddWatchSelection)RegistryHelper.GetRegistryKeyValue<int>(this._regPath, "DefaultWatchSelection", (int)AddWatchSelection.SelectedItems);
      this.DefaultInitialDateField = (PjField)RegistryHelper.GetRegistryKeyValue<int>(this._regPath, "DefaultInitialDateField", (int)PjField.pjTaskFinish);
    }
    private void GetProjectLevelSettings()
    {
    }

    public void Save()
    {
      this.SaveRegistryLevelSettings();
      this.SaveProjectLevelSettings();
    }
    /// <summary>
    /// StartupDockPosition is not written here because its change handler already saves it whenever
    /// it changes.
    /// </summary>
    private void SaveRegistryLevelSettings()
    {
      RegistryHelper.SaveRegistryKeyValue(this._regPath, "DefaultCalculation", this.DefaultCalculation);
      RegistryHelper.SaveRegistryKeyValue(this._regPath, "DefaultWatchSelection", this.DefaultWatchSelection);
      RegistryHelper.SaveRegistryKeyValue(this._regPath, "DefaultInitialDateField", this.DefaultInitialDateField);
    }
    private void SaveProjectLevelSettings()
    {
    }

    public void Dispose()
    {
      this.UnhookEvents();
    }

    public void HookupEvents()
    {
      // The flag means a second call attaches nothing, so the handler never runs twice per change.
      if (!this.EventsHookedUp)
      {
        this.PropertyChanged += this.WatchlistSettings_PropertyChanged;
        this.EventsHookedUp = true;
      }
    }
    public void UnhookEvents()
    {
      if (this.EventsHookedUp)
      {
        this.PropertyChanged -= this.WatchlistSettings_PropertyChanged;
        this.EventsHookedUp = false;
      }
    }

    public void ResetToDefault()
    {
      // While events are hooked, this dock position reset is written to the registry at once; the
      // other three values stay in memory until Save.
      this.StartupDockPosition = TaskPaneDockPosition.Left;
      this.DefaultInitialDateField = PjField.pjTaskFinish;
      this.DefaultWatchSelection = AddWatchSelection.SelectedItems;
      this.DefaultCalculation = ToolCalculationStatus.Automatic;
    }

    public WatchlistSettings Clone()
    {
      // The new instance runs the full constructor, reading the registry and hooking its own
      // handler, before these copies overwrite what it loaded; copying StartupDockPosition
      // therefore saves it to the registry when it differs from the stored value.
      WatchlistSettings settings = new WatchlistSettings(ContainerLocator.Container.Resolve<IAldeTix>(), _mspHelper);
      settings.DefaultCalculation = this.DefaultCalculation;
      settings.DefaultInitialDateField = this.DefaultInitialDateField;
      settings.DefaultWatchSelection = this.DefaultWatchSelection;
      settings.StartupDockPosition = this.StartupDockPosition;
      return settings;
    }
  }
}
