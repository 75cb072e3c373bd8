/*
 * Backs a Prism dialog where the user picks which task columns a dependency tracer shows: six
 * display toggles and five extra field slots chosen from Microsoft Project task fields. The
 * constructor copies the saved settings into bindable properties, builds the list of pickable
 * fields from the active application and resolves each saved field constant back to an entry of
 * that list. OnDialogOpened records whether the active project has inserted subprojects, which the
 * save command uses to refuse the ID column. Edits stay in this view model until the save command
 * validates them, writes them back into the settings object and persists it.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Prism.Commands;
using Prism.Services.Dialogs;
using MibeTra.ViewModels;
using TalteRo.DependencyAnalysis;

namespace MibeTra.ViewModels
{
  public class DependencyTracerConfigViewModel : MSProjectViewModelBase, IDialogAware


  {

    #region Properties



    #region DTSettings

    /// <summary>
    /// The injected settings object that the constructor reads from and the save command writes
    /// back to before calling SaveSettings.
    /// </summary>
    private IDependencyTracerSettings _dtSettings;

    public IDependencyTracerSettings DTSettings
    {
      get => _dtSettings;
      set => SetProperty(ref _dtSettings, value);
    }

    #endregion DTSettings

    #region AdditionalFields

    /// <summary>
    /// Options for all five slot pickers, rebuilt as a whole by LoadAdditionalFieldsCollection;
    /// index 0 holds the none entry that unmatched slots fall back to.
    /// </summary>
    private ObservableCollection<IMSPField> _additionalFields = new ObservableCollection<IMSPField>();

    public ObservableCollection<IMSPField> AdditionalFields
    {
      get => _additionalFields;
      set => SetProperty(ref _additionalFields, value);
    }

    #endregion AdditionalFields

    #region AdditionalField1

    /// <summary>
    /// Each slot holds an entry of AdditionalFields, so it has both FieldConstant, which is what
    /// gets saved, and IsNull, which the save check reads.
    /// </summary>
    private IMSPField _additionalField1;

    public IMSPField AdditionalField1
    {
      get => _additionalField1;
      set => SetProperty(ref _additionalField1, value);
    }

    #endregion AdditionalField1

    #region AdditionalField2

    private IMSPField _additionalField2;

    public IMSPField AdditionalField2
    {
      get => _additionalField2;
      set => SetProperty(ref _additionalField2, value);
    }

    #endregion AdditionalField2

    #region AdditionalField3

    private IMSPField _additionalField3;

    public IMSPField AdditionalField3
    {
      get => _additionalField3;
      set => SetProperty(ref _additionalField3, value);
    }

    #endregion AdditionalField3

    #region AdditionalField4

    private IMSPField _additionalField4;

    public IMSPField AdditionalField4
    {
      get => _additionalField4;
      set => SetProperty(ref _additionalField4, value);
    }

    #endregion AdditionalField4

    #region AdditionalField5

    private IMSPField _additionalField5;

    public IMSPField AdditionalField5
    {
      get => _additionalField5;
      set => SetProperty(ref _additionalField5, value);
    }

    #endregion AdditionalField5

    #region DisplayID

    /// <summary>
    /// The six display flags are working copies of the Show settings, so unchecking a box changes
    /// nothing saved until the save command runs.
    /// </summary>
    private bool _displayID;

    public bool DisplayID
    {
      get => _displayID;
      set => SetProperty(ref _displayID, value);
    }

    #endregion DisplayID

    #region DisplayUniqueID

    private bool _displayUniqueID;

    public bool DisplayUniqueID
    {
      get => _displayUniqueID;
      set => SetProperty(ref _displayUniqueID, value);
    }

    #endregion DisplayUniqueID

    #region DisplayName

    private bool _displayName;

    public bool DisplayName
    {
      get => _displayName;
      set => SetProperty(ref _displayName, value);
    }

    #endregion DisplayName

    #region DisplayRelationshipType

    private bool _displayRelationshipType;

    public bool DisplayRelationshipType
    {
      get => _displayRelationshipType;
      set => SetProperty(ref _displayRelationshipType, value);
    }

    #endregion DisplayRelationshipType

    #region DisplayLag

    private bool _displayLag;

    public bool DisplayLag
    {
      get => _displayLag;
      set => SetProperty(ref _displayLag, value);
    }

    #endregion DisplayLag

    #region DisplayDrivingSlack

    private bool _displayDrivingSlack;

    public bool DisplayDrivingSlack
    {
      get => _displayDrivingSlack;
      set => SetProperty(ref _displayDrivingSlack, value);
    }

    #endregion DisplayDrivingSlack

    #region ActiveProjectDoesNotHaveSubprojects

    /// <summary>
    /// Starts false and is only set in OnDialogOpened, so until that runs the save command treats
    /// the project as having subprojects and turns the ID column off.
    /// </summary>
    private bool _activeProjectDoesNotHaveSubprojects;

    public bool ActiveProjectDoesNotHaveSubprojects
    {
      get => _activeProjectDoesNotHaveSubprojects;
      set => SetProperty(ref _activeProjectDoesNotHaveSubprojects, value);
    }

    #endregion ActiveProjectDoesNotHaveSubprojects

    #endregion Properties

    #region Constructor





    public DependencyTracerConfigViewModel(IDependencyTracerSettings dtSettings, IMSPHelper mspHelper) : base(mspHelper)
    {

      Title = @"Configure Dependency Tracer";
      DTSettings = dtSettings;

      // The flags are copied before the field list is built; the slot lookups below need
      // AdditionalFields to exist first, so LoadAdditionalFieldsCollection must stay ahead of
      // them.
      DisplayID = DTSettings.ShowID;
      DisplayUniqueID = DTSettings.ShowUniqueID;
      DisplayName = DTSettings.ShowName;
      DisplayRelationshipType = DTSettings.ShowRelationshipType;
      DisplayLag = DTSettings.ShowLag;
      DisplayDrivingSlack = DTSettings.ShowDrivingSlack;

      LoadAdditionalFieldsCollection();

      // LastOrDefault picks the last match if a constant appears more than once in the list. If
      // the saved constant is no longer in the list, for example a custom field that has since
      // been removed, the slot falls back to the first entry, "None".
      AdditionalField1 = AdditionalFields.Where(f => f.FieldConstant == DTSettings.AdditionalField1).LastOrDefault() ?? AdditionalFields[0];
      AdditionalField2 = AdditionalFields.Where(f => f.FieldConstant == DTSettings.AdditionalField2).LastOrDefault() ?? AdditionalFields[0];
      AdditionalField3 = AdditionalFields.Where(f => f.FieldConstant == DTSettings.AdditionalField3).LastOrDefault() ?? AdditionalFields[0];
      AdditionalField4 = AdditionalFields.Where(f => f.FieldConstant == DTSettings.AdditionalField4).LastOrDefault() ?? AdditionalFields[0];
      AdditionalField5 = AdditionalFields.Where(f => f.FieldConstant == DTSettings.AdditionalField5).LastOrDefault() ?? AdditionalFields[0];

    }

    #endregion Constructor

    #region Functions

    /// <summary>
    /// Order of additions is the order offered to the user: the none entry first, then fixed task
    /// fields, with each group of custom fields placed after the built-in fields of the same kind,
    /// such as the custom date fields after the actual start field.
    /// </summary>
    private void LoadAdditionalFieldsCollection()
    {
      var addFields = new List<IMSPField>();
      var app = _mspHelper.Application;

      // Refreshes the helper's custom field data before the GetMSPFields calls below read it, so
      // custom fields created in the project are offered.
      _mspHelper.Fields.RefreshCustomFields();

      // Must stay first: the constructor's fallback takes AdditionalFields[0] for any saved
      // constant it cannot match.
      addFields.Add(MSPField.NoneField());
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskID));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskProject));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskContact));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskWBS));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskPriority));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskPercentComplete));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskPhysicalPercentComplete));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskPercentWorkComplete));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskTotalSlack));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskWork));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskRemainingWork));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskDeadline));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskResume));

      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskConstraintType));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskConstraintDate));

      // The active flag field is only offered when the application supports inactive tasks, so the
      // list length and the positions of all later entries depend on the host version.
      if (app.SupportsInactiveTasks())
        addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskActive));

      addFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjTask));
      addFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Number, PjFieldType.pjTask));
      addFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Flag, PjFieldType.pjTask));
      addFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.OutlineCode, PjFieldType.pjTask));

      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskStart));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskEarlyStart));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskLateStart));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskActualStart));

      addFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Date, PjFieldType.pjTask));

      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskBaselineStart));

      addFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.BaselineStart, PjFieldType.pjTask));

      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskFinish));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskEarlyFinish));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskLateFinish));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskActualFinish));

      addFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Finish, PjFieldType.pjTask));

      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskBaselineFinish));

      addFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.BaselineFinish, PjFieldType.pjTask));
      addFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Duration, PjFieldType.pjTask));

      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskDuration));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskRemainingDuration));

      addFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Cost, PjFieldType.pjTask));

      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskCost));
      addFields.Add(app.GetMSPField(Microsoft.Office.Interop.MSProject.PjField.pjTaskRemainingCost));

      addFields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.BaselineCost, PjFieldType.pjTask));

      // The list is built first and wrapped once, so bindings see a single property change instead
      // of one collection change per added field.
      AdditionalFields = new ObservableCollection<IMSPField>(addFields);
    }



    #region SaveSettingsCommand

    private DelegateCommand _saveSettingsCommand;
    /// <summary>
    /// Created on first access and cached, so the view always binds to the same command instance.
    /// </summary>
    public DelegateCommand SaveSettingsCommand => _saveSettingsCommand ?? (_saveSettingsCommand = new DelegateCommand(ExecuteSaveSettingsCommand, CanExecuteSaveSettingsCommand));

    void ExecuteSaveSettingsCommand()
    {
      // With subprojects present the ID column is switched off with a warning and the save goes
      // on; for example, ID ticked in a master file with Name also ticked saves with ID off and
      // Name on.
      if (DisplayID && ! ActiveProjectDoesNotHaveSubprojects)
      {
        MessageBox.Show("You cannot show the ID field in a Master project file that contains inserted subprojects.", "BRASATEC Tools", MessageBoxButton.OK, MessageBoxImage.Warning);
        DisplayID = false;
      }

      // The save is refused only when ID, Unique ID and Name are all off and every slot holds a
      // field whose IsNull is true; one chosen extra field is enough to pass. Because the ID check
      // runs first, a master project with only ID ticked and all slots empty shows both warnings
      // and nothing is written.
      if (!DisplayID && !DisplayUniqueID && !DisplayName &&
        AdditionalField1.IsNull && AdditionalField2.IsNull && AdditionalField3.IsNull && AdditionalField4.IsNull && AdditionalField5.IsNull)
      {
        MessageBox.Show("You must choose to include at least one of the following options in the dependency Tracer:\n\nID\nUnique ID\nName", "BRASATEC Tools", MessageBoxButton.OK, MessageBoxImage.Warning);
        return;
      }

      // Settings are changed only after both checks pass, so a refused save leaves the settings
      // object untouched.
      DTSettings.ShowID = DisplayID;
      DTSettings.ShowUniqueID = DisplayUniqueID;
      DTSettings.ShowName = DisplayName;
      DTSettings.ShowRelationshipType = DisplayRelationshipType;
      DTSettings.ShowLag = DisplayLag;
      DTSettings.ShowDrivingSlack = DisplayDrivingSlack;
      // Only the field constant is stored; the constructor maps it back to a list entry the next
      // time the dialog is built.
      DTSettings.AdditionalField1 = AdditionalField1.FieldConstant;
      DTSettings.AdditionalField2 = AdditionalField2.FieldConstant;
      DTSettings.AdditionalField3 = AdditionalField3.FieldConstant;
      DTSettings.AdditionalField4 = AdditionalField4.FieldConstant;
      DTSettings.AdditionalField5 = AdditionalField5.FieldConstant;

      // Persists the values assigned above; the confirmation message follows only after this call
      // returns.
      DTSettings.SaveSettings();

      MessageBox.Show("Dependency Tracer configuration has been saved", "BRASATEC Tools", MessageBoxButton.OK, MessageBoxImage.Information);
    }

    bool CanExecuteSaveSettingsCommand()
    {
      return true;
    }

    #endregion Save Configuration Command

    public event System.Action<IDialogResult> RequestClose;

    #region Clear All Command

    private DelegateCommand _clearAllCommand;
    /// <summary>
    /// Same lazy, cached pattern as SaveSettingsCommand.
    /// </summary>
    public DelegateCommand ClearAllCommand => _clearAllCommand ?? (_clearAllCommand = new DelegateCommand(ExecuteClearAllCommand, CanExecuteClearAllCommand));

    void ExecuteClearAllCommand()
    {
      // Finds the reset value by the display name "None" rather than by position, and all five
      // slots receive that same instance; if no entry has that name, FirstOrDefault gives null and
      // every slot is set to null.
      var noneField = AdditionalFields.Where(f => f.Name == "None").FirstOrDefault();
      AdditionalField1 = noneField;
      AdditionalField2 = noneField;
      AdditionalField3 = noneField;
      AdditionalField4 = noneField;
      AdditionalField5 = noneField;
    }

    bool CanExecuteClearAllCommand()
    {
      return true;
    }

    #endregion Clear All Command

    /// <summary>
    /// Always allows the dialog to close, and no state needs releasing on close.
    /// </summary>
    public bool CanCloseDialog()
    {
      return true;
    }

    public void OnDialogClosed()
    {
    }

    /// <summary>
    /// Prism calls this after the constructor, once the dialog is shown.
    /// </summary>
    public void OnDialogOpened(IDialogParameters parameters)
    {
      // Refreshes the helper's custom field data again, but AdditionalFields is not rebuilt here,
      // so the picker keeps the list made in the constructor.
      _mspHelper.Fields.RefreshCustomFields();

      // Any inserted subproject counts, so a project with one subproject sets the flag to false
      // and the save command will refuse the ID column.
      if (_mspHelper.Application.ActiveProject.Subprojects.Count == 0)
      {
        ActiveProjectDoesNotHaveSubprojects = true;
      }
      else
      {
        ActiveProjectDoesNotHaveSubprojects = false;
      }
    }

    #endregion Functions



  }
}
