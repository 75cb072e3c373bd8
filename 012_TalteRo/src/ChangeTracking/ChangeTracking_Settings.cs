/*
 * Holds the change-tracking options for one project in two stores. The dock position lives in a
 * registry folder chosen by mode, and the other settings live in custom properties of the open
 * Project. The base constructor builds the registry path, then creates defaults before reading
 * them, first for the registry and then for the project. The recorder subclass adds its own flags
 * by overriding the three virtual project methods, each of which calls base first. Only the dock
 * position is written back as soon as it changes; project values are written only when Save runs,
 * and SetProject repeats the create-then-read step for a new project.
 */
using Microsoft.Office.Interop.MSProject;
using Prism.Mvvm;
using Prism.Events;
using TalteRo.Settings;
using CyraVik.Common;
using CyraVik.Common.Events;
using CyraVik.Common.Registry;
using System;
using MSProj = MSProjectUtilities;

namespace TalteRo.ChangeTracking
{
	/// <summary>
	/// Adds per-category record switches to the shared settings, stored in project custom
	/// properties whose names are ChangeRecorderSetting member texts and which default to true.
	/// </summary>
	public class ChangeRecorderSettings : ChangeTrackingSettings
	{
		#region FIELDS


		/// <summary>
		/// Each backing field pairs with one Record property; values arrive through
		/// GetProjectLevelSettings and leave through SaveProjectLevelSettings.
		/// </summary>
		private bool _recordAddedTasks;
		private bool _recordDeletedTasks;
		private bool _recordChangedTaskFields;
		private bool _recordAddedDependencies;
		private bool _recoredDeletedDependencies;
		private bool _recordChangedDependencies;
		private bool _recordAddedAssignments;
		private bool _recordDeletedAssignments;
		private bool _recordChangedAssignmentFields;
		private bool _recordSetBaselinePlans;
		private bool _recordSetInterimPlans;
		private bool _recordClearedInterimPlans;
		private string _exportDirectory;


		#endregion

		#region PROPERTIES

		#region RECORDER PROPERTIES

		/// <summary>
		/// Only the first two flags carry SettingStorage; the load and save methods below treat all
		/// twelve flags alike.
		/// </summary>
		[CyraVik.Common.Settings.SettingStorage(CyraVik.Common.Settings.SettingStorageLocation.FileProperties)]
		public bool RecordAddedTasks
		{
			get { return _recordAddedTasks; }
			set { SetProperty(ref _recordAddedTasks, value); }
		}
		[CyraVik.Common.Settings.SettingStorage(CyraVik.Common.Settings.SettingStorageLocation.FileProperties)]
		public bool RecordDeletedTasks
		{
			get { return _recordDeletedTasks; }
			set { SetProperty(ref _recordDeletedTasks, value); }
		}
		public bool RecordChangedTaskFields
		{
			get { return _recordChangedTaskFields; }
			set { SetProperty(ref _recordChangedTaskFields, value); }
		}

		public bool RecordAddedDependencies
		{
			get { return _recordAddedDependencies; }
			set { SetProperty(ref _recordAddedDependencies, value); }
		}

		public bool RecordDeletedDependencies
		{
			get { return _recoredDeletedDependencies; }
			set { SetProperty(ref _recoredDeletedDependencies, value); }
		}

		public bool RecordChangedDependencies
		{
			get { return _recordChangedDependencies; }
			set { SetProperty(ref _recordChangedDependencies, value); }
		}

		public bool RecordAddedAssignments
		{
			get { return _recordAddedAssignments; }
			set { SetProperty(ref _recordAddedAssignments, value); }
		}

		public bool RecordDeletedAssignments
		{
			get { return _recordDeletedAssignments; }
			set { SetProperty(ref _recordDeletedAssignments, value); }
		}

		public bool RecordChangedAssignmentFields
		{
			get { return _recordChangedAssignmentFields; }
			set { SetProperty(ref _recordChangedAssignmentFields, value); }
		}

		public bool RecordSetBaselinePlans
		{
			get { return _recordSetBaselinePlans; }
			set { SetProperty(ref _recordSetBaselinePlans, value); }
		}
		public bool RecordSetInterimPlans
		{
			get { return _recordSetInterimPlans; }
			set { SetProperty(ref _recordSetInterimPlans, value); }
		}
		public bool RecordClearedInterimPlans
		{
			get { return _recordClearedInterimPlans; }
			set { SetProperty(ref _recordClearedInterimPlans, value); }
		}

		/// <summary>
		/// ExportDirectory is not read from or written to the project or registry by the methods
		/// shown, so it keeps whatever a caller assigns for the life of this object.
		/// </summary>
		public string ExportDirectory
		{
			get { return _exportDirectory; }
			set { SetProperty(ref _exportDirectory, value); }
		}
		#endregion
		#endregion

		/// <summary>
		/// Record mode makes the base use the registry folder "Default Change Recorder Settings"
		/// and the key prefix ChangeRecord_. The base constructor calls the overridden project
		/// methods before this body runs, so the subclass fields are filled during base
		/// construction.
		/// </summary>
		public ChangeRecorderSettings(CyraVik.Common.IAldeTix ssiApp, Microsoft.Office.Interop.MSProject.Project prj)
			: base(ssiApp, prj, ChangeTrackingMode.Record)
		{

		}

		#region PROJECT LEVEL SETTINGS

		/// <summary>
		/// Creates each recorder key with a default of true, and the read step also falls back to
		/// true, so a project missing a key records that category. The null check repeats because
		/// the base method returning early does not stop this override.
		/// </summary>
		protected override void SetupProjectLevelSettings()
		{
			base.SetupProjectLevelSettings();
			if (_prj == null)
				return;


			// Key names come from the enum member text, for example ChangeRecord_RecordAddedTasks;
			// renaming a member changes the stored key and leaves values saved under the old name
			// unread.
			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordAddedTasks.ToString(), true);
			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordDeletedTasks.ToString(), true);
			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordChangedTaskFields.ToString(), true);
			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordAddedDependencies.ToString(), true);
			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordDeletedDependencies.ToString(), true);
			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordChangedDependencies.ToString(), true);
			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordAddedResourceAssignments.ToString(), true);
			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordDeletedResourceAssignments.ToString(), true);
			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordChangedResourceAssignmentFields.ToString(), true);
			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordAddedResources.ToString(), true);
			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordDeletedResources.ToString(), true);
			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordChangedResourceFields.ToString(), true);

			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordTaskPositionChanges.ToString(), true);

			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordSetBaselinePlans.ToString(), true);
			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordSetInterimPlans.ToString(), true);
			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordClearedInterimPlans.ToString(), true);
		}
		/// <summary>
		/// Assigns through the properties rather than the fields, so each loaded value raises
		/// PropertyChanged for bound views.
		/// </summary>
		public override void GetProjectLevelSettings()
		{
			base.GetProjectLevelSettings();
			if (_prj == null)
				return;

			RecordAddedTasks = MSProj.MSPProjectExtensions.GetCustomProperty<bool>(_prj, ChangeRecorderSetting.ChangeRecord_RecordAddedTasks.ToString(), true);
			RecordDeletedTasks = MSProj.MSPProjectExtensions.GetCustomProperty<bool>(_prj, ChangeRecorderSetting.ChangeRecord_RecordDeletedTasks.ToString(), true);
			RecordChangedTaskFields = MSProj.MSPProjectExtensions.GetCustomProperty<bool>(_prj, ChangeRecorderSetting.ChangeRecord_RecordChangedTaskFields.ToString(), true);
			RecordAddedDependencies = MSProj.MSPProjectExtensions.GetCustomProperty<bool>(_prj, ChangeRecorderSetting.ChangeRecord_RecordAddedDependencies.ToString(), true);
			RecordDeletedDependencies = MSProj.MSPProjectExtensions.GetCustomProperty<bool>(_prj, ChangeRecorderSetting.ChangeRecord_RecordDeletedDependencies.ToString(), true);
			RecordChangedDependencies = MSProj.MSPProjectExtensions.GetCustomProperty<bool>(_prj, ChangeRecorderSetting.ChangeRecord_RecordChangedDependencies.ToString(), true);
			RecordAddedAssignments = MSProj.MSPProjectExtensions.GetCustomProperty<bool>(_prj, ChangeRecorderSetting.ChangeRecord_RecordAddedResourceAssignments.ToString(), true);
			RecordDeletedAssignments = MSProj.MSPProjectExtensions.GetCustomProperty<bool>(_prj, ChangeRecorderSetting.ChangeRecord_RecordDeletedResourceAssignments.ToString(), true);
			RecordChangedAssignmentFields = MSProj.MSPProjectExtensions.GetCustomProperty<bool>(_prj, ChangeRecorderSetting.ChangeRecord_RecordChangedResourceAssignmentFields.ToString(), true);
			RecordSetBaselinePlans = MSProj.MSPProjectExtensions.GetCustomProperty<bool>(_prj, ChangeRecorderSetting.ChangeRecord_RecordSetBaselinePlans.ToString(), true);
			RecordSetInterimPlans = MSProj.MSPProjectExtensions.GetCustomProperty<bool>(_prj, ChangeRecorderSetting.ChangeRecord_RecordSetInterimPlans.ToString(), true);
			RecordClearedInterimPlans = MSProj.MSPProjectExtensions.GetCustomProperty<bool>(_prj, ChangeRecorderSetting.ChangeRecord_RecordClearedInterimPlans.ToString(), true);
		}

		/// <summary>
		/// Mirrors GetProjectLevelSettings key for key; a new flag needs an entry in both methods
		/// and in the setup method.
		/// </summary>
		protected override void SaveProjectLevelSettings()
		{
			base.SaveProjectLevelSettings();
			if (_prj == null)
				return;

			MSProj.MSPProjectExtensions.SetCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordAddedTasks.ToString(), RecordAddedTasks);
			MSProj.MSPProjectExtensions.SetCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordDeletedTasks.ToString(), RecordDeletedTasks);
			MSProj.MSPProjectExtensions.SetCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordChangedTaskFields.ToString(), RecordChangedTaskFields);
			MSProj.MSPProjectExtensions.SetCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordAddedDependencies.ToString(), RecordAddedDependencies);
			MSProj.MSPProjectExtensions.SetCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordDeletedDependencies.ToString(), RecordDeletedDependencies);
			MSProj.MSPProjectExtensions.SetCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordChangedDependencies.ToString(), RecordChangedDependencies);
			MSProj.MSPProjectExtensions.SetCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordAddedResourceAssignments.ToString(), RecordAddedAssignments);
			MSProj.MSPProjectExtensions.SetCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordDeletedResourceAssignments.ToString(), RecordDeletedAssignments);
			MSProj.MSPProjectExtensions.SetCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordChangedResourceAssignmentFields.ToString(), RecordChangedAssignmentFields);
			MSProj.MSPProjectExtensions.SetCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordSetBaselinePlans.ToString(), RecordSetBaselinePlans);
			MSProj.MSPProjectExtensions.SetCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordSetInterimPlans.ToString(), RecordSetInterimPlans);
			MSProj.MSPProjectExtensions.SetCustomProperty(_prj, ChangeRecorderSetting.ChangeRecord_RecordClearedInterimPlans.ToString(), RecordClearedInterimPlans);
		}

		#endregion

		#region DATA

		/// <summary>
		/// Member spellings double as custom property names, so they are part of the stored format
		/// in every project file.
		/// </summary>
		private enum ChangeRecorderSetting
		{
			ChangeRecord_TrackingUID,
			ChangeRecord_TaskFieldsToIgnore,
			ChangeRecord_ResourceFieldsToIgnore,
			ChangeRecord_AssignmentFieldsToIgnore,

			ChangeRecord_RecordAddedTasks,
			ChangeRecord_RecordDeletedTasks,
			ChangeRecord_RecordChangedTaskFields,

			ChangeRecord_RecordAddedDependencies,
			ChangeRecord_RecordDeletedDependencies,
			ChangeRecord_RecordChangedDependencies,

			ChangeRecord_RecordAddedResourceAssignments,
			ChangeRecord_RecordDeletedResourceAssignments,
			ChangeRecord_RecordChangedResourceAssignmentFields,

			ChangeRecord_RecordAddedResources,
			ChangeRecord_RecordDeletedResources,
			ChangeRecord_RecordChangedResourceFields,
			ChangeRecord_ResourceTrackingUniqueID,

			ChangeRecord_RecordTaskPositionChanges,

			ChangeRecord_RecordSetBaselinePlans,
			ChangeRecord_RecordSetInterimPlans,
			ChangeRecord_RecordClearedInterimPlans,
		}


		#endregion
	}

	/// <summary>
	/// Base for recorder and importer settings. Mode picks both the registry folder name and the
	/// Change{Mode}_ prefix of the shared project keys.
	/// </summary>
	public abstract class ChangeTrackingSettings : BindableBase, ITaskPaneSettings, IHasEvents, IDisposable
	{
		protected Project _prj;
		protected string _regPath;

		#region PROPERTIES


		/// <summary>
		/// The task field that holds each task's tracking ID, defaulting to the native task unique
		/// ID when the project has no stored choice.
		/// </summary>
		Microsoft.Office.Interop.MSProject.PjField _trackingUniqueIDField;
		private Microsoft.Office.Interop.MSProject.PjField _resourceTrackingUniqueIDField;
		private TaskPaneDockPosition _startupDockPosition;

		public bool EventsHookedUp { get; protected set; }
		public ChangeTrackingMode Mode { get; private set; }

		public Microsoft.Office.Interop.MSProject.PjField TrackingUniqueIDField
		{
			get { return _trackingUniqueIDField; }
			set { SetProperty(ref _trackingUniqueIDField, value); }
		}


		public Microsoft.Office.Interop.MSProject.PjField ResourceTrackingUniqueIDField
		{
			get { return _resourceTrackingUniqueIDField; }
			set { SetProperty(ref _resourceTrackingUniqueIDField, value); }
		}
		public TaskPaneDockPosition StartupDockPosition
		{
			get { return _startupDockPosition; }
			set { SetProperty(ref _startupDockPosition, value); }
		}

		/// <summary>
		/// Start as empty arrays so callers can enumerate them before a project is loaded or while
		/// _prj is null.
		/// </summary>
		public Microsoft.Office.Interop.MSProject.PjField[] TaskFieldsToIgnore { get; set; } = new PjField[] { };
		public Microsoft.Office.Interop.MSProject.PjAssignmentField[] AssignmentFieldsToIgnore { get; set; } = new PjAssignmentField[] { };

		#endregion

		#region CONSTRUCTOR

		/// <summary>
		/// The handler is attached only after InitializeSettings, so loading StartupDockPosition
		/// from the registry does not immediately write the same value back.
		/// </summary>
		public ChangeTrackingSettings(CyraVik.Common.IAldeTix ssiApp, Project prj, ChangeTrackingMode mode)
		{
			_prj = prj;
			string modeStr = string.Empty;
			if (mode == ChangeTrackingMode.Record)
				modeStr = "Recorder";
			if (mode == ChangeTrackingMode.Import)
				modeStr = "Importer";

			Mode = mode;

			_regPath = System.IO.Path.Combine(ssiApp.BaseRegistryPath, "Default Change " + modeStr + " Settings");
			InitializeSettings();

			PropertyChanged += ChangeRecorderSettingsBase_PropertyChanged;
		}

		/// <summary>
		/// Persists StartupDockPosition to the registry on every change; other properties reach
		/// storage only through Save.
		/// </summary>
		private void ChangeRecorderSettingsBase_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
		{
			switch (e.PropertyName)
			{
				case "StartupDockPosition":
					RegistryHelper.SaveRegistryKeyValue(_regPath, "StartupDockPosition", StartupDockPosition);
					break;
				default:
					break;
			}

		}

		#endregion

		#region SETTINGS

		/// <summary>
		/// Each Setup call runs before its Get, so a missing value is created with its default
		/// before it is read.
		/// </summary>
		private void InitializeSettings()
		{
			SetupRegistryLevelSettings();
			GetRegistryLevelSettings();

			SetupProjectLevelSettings();
			GetProjectLevelSettings();
		}

		#region REGISTRY LEVEL SETTINGS

		private void SetupRegistryLevelSettings()
		{
			RegistryHelper.CreateRegistryPath(_regPath);
			// The default dock position is Left; it is read back as an int and cast to the enum.
			RegistryHelper.CreateRegistryKey(_regPath, "StartupDockPosition", TaskPaneDockPosition.Left);
		}
		private void GetRegistryLevelSettings()
		{
			StartupDockPosition = (TaskPaneDockPosition)RegistryHelper.GetRegistryKeyValue<int>(_regPath, "StartupDockPosition", (int)TaskPaneDockPosition.Left);
		}

		#endregion

		#region PROJECT LEVEL SETTINGS
		/// <summary>
		/// Seeds defaults of the native task and resource unique ID fields and empty ignore lists.
		/// </summary>
		protected virtual void SetupProjectLevelSettings()
		{
			if (_prj == null)
				return;

			// The key text follows the mode, for example ChangeRecord_TrackingUID in Record mode
			// and ChangeImport_TrackingUID in Import mode.
			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, $"Change{Mode.ToString()}_TrackingUID", PjField.pjTaskUniqueID);
			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, $"Change{Mode.ToString()}_ResourceTrackingUID", PjField.pjResourceUniqueID);
			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, $"Change{Mode.ToString()}_TaskFieldsToIgnore", new PjField[] { });
			MSProj.MSPProjectExtensions.AddCustomProperty(_prj, $"Change{Mode.ToString()}_AssignmentFieldsToIgnore", new PjField[] { });
		}
		public virtual void GetProjectLevelSettings()
		{
			if (_prj == null)
				return;

			TrackingUniqueIDField = MSProj.MSPProjectExtensions.GetCustomProperty<PjField>(_prj, $"Change{Mode.ToString()}_TrackingUID", PjField.pjTaskUniqueID);
			ResourceTrackingUniqueIDField = MSProj.MSPProjectExtensions.GetCustomProperty<PjField>(_prj, $"Change{Mode.ToString()}_ResourceTrackingUID", PjField.pjResourceUniqueID);
			TaskFieldsToIgnore = MSProj.MSPProjectExtensions.GetCustomProperty<PjField[]>(_prj, $"Change{Mode.ToString()}_TaskFieldsToIgnore", new PjField[] { });
			AssignmentFieldsToIgnore = MSProj.MSPProjectExtensions.GetCustomProperty<PjAssignmentField[]>(_prj, $"Change{Mode.ToString()}_AssignmentFieldsToIgnore", new PjAssignmentField[] { });
		}

		/// <summary>
		/// Overridden by the recorder, which saves its flags after these shared keys; reached only
		/// through Save.
		/// </summary>
		protected virtual void SaveProjectLevelSettings()
		{
			if (_prj == null)
				return;

			MSProj.MSPProjectExtensions.SetCustomProperty(_prj, $"Change{Mode.ToString()}_TrackingUID", TrackingUniqueIDField);
			MSProj.MSPProjectExtensions.SetCustomProperty(_prj, $"Change{Mode.ToString()}_ResourceTrackingUID", ResourceTrackingUniqueIDField);
			MSProj.MSPProjectExtensions.SetCustomProperty(_prj, $"Change{Mode.ToString()}_TaskFieldsToIgnore", TaskFieldsToIgnore);
			MSProj.MSPProjectExtensions.SetCustomProperty(_prj, $"Change{Mode.ToString()}_AssignmentFieldsToIgnore", AssignmentFieldsToIgnore);
		}
		#endregion

		#endregion

		/// <summary>
		/// Writes project-level values only; the registry value was already saved when it changed.
		/// </summary>
		public void Save()
		{
			SaveProjectLevelSettings();
		}

		/// <summary>
		/// Compares object references. Passing the same project does nothing. Passing null clears
		/// _prj, and because every project method then returns early, the properties keep their
		/// previous values.
		/// </summary>
		public void SetProject(Project prj)
		{
			if (_prj != prj)
			{
				_prj = prj;
				SetupProjectLevelSettings();
				GetProjectLevelSettings();
			}
		}

		public void HookupEvents()
		{
		}

		public void UnhookEvents()
		{
		}

		/// <summary>
		/// After this runs, Save does nothing, because the base and recorder project methods both
		/// check _prj for null.
		/// </summary>
		public void Dispose()
		{
			PropertyChanged -= ChangeRecorderSettingsBase_PropertyChanged;
			_prj = null;
		}
	}
	/// <summary>
	/// Mode also sets the registry folder word, Recorder or Importer, and the project key prefix.
	/// </summary>
	public enum ChangeTrackingMode
	{
		Record,
		Import
	}
}
