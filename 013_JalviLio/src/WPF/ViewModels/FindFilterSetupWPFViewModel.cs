/*
 * View model for the lookup settings screen. It tracks the active Microsoft Project project and
 * lists the task fields the lookup can use, each with its custom name and a list of possibility
 * strings. PopulateMSPFields rebuilds that list from 5 base fields plus 30 Text, 20 Number and 10
 * Date fields, 65 in all, and reads custom names through PrjApp. The window handlers refresh
 * ActivePrj and its names before rebuilding. The remove command edits the selected field's
 * possibilities, and its can-execute check also updates CanRemove for binding.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using JalviLio.Settings;
using JalviLio.Utilities;
using Prism.Commands;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using Application = Microsoft.Office.Interop.MSProject.Application;

namespace JalviLio.WPF.ViewModels
{
    public class FindFilterSetupWPFViewModel : ViewModelBase
    {
        /// <summary>
        /// Summary task name of the active project, refreshed together with the project in the
        /// window handlers.
        /// </summary>
        private string _activeProjectTaskZeroName;
        private Project _activePrj;
        public Project ActivePrj { get { return _activePrj; } set { SetProperty(ref _activePrj, value); } }

        private string _activeProjectName;
        public string ActiveProjectName { get { return _activeProjectName; } set { SetProperty(ref _activeProjectName, value); } }

        private ObservableCollection<MSPField> _mspFields;
        public ObservableCollection<MSPField> MSPFields { get { return _mspFields; } set { SetProperty(ref _mspFields, value); } }

        private List<string> _selectedMSPFieldPossibilities;
        public List<string> SelectedMSPFieldPossibilities { get { return _selectedMSPFieldPossibilities; } set { SetProperty(ref _selectedMSPFieldPossibilities, value); } }

        /// <summary>
        /// The field whose possibilities the remove command edits; while it is null, removal is
        /// disabled.
        /// </summary>
        private MSPField _selectedMSPFieldObject;
        public MSPField SelectedMSPFieldObject { get { return _selectedMSPFieldObject; } set { SetProperty(ref _selectedMSPFieldObject, value); } }

        /// <summary>
        /// Must be set before the field list is built, since custom names are read through it; a
        /// null value gives fields with no custom names.
        /// </summary>
        private Application _prjApp;
        public Application PrjApp { get { return _prjApp; } set { SetProperty(ref _prjApp, value); } }

        private string _selectedPossibility;
        public string SelectedPossibility { get { return _selectedPossibility; } set { SetProperty(ref _selectedPossibility, value); } }

        /// <summary>
        /// Holds the last can-execute result so the view can bind to it.
        /// </summary>
        private bool _canRemove;
        public bool CanRemove { get { return _canRemove; } set { SetProperty(ref _canRemove, value); } }
        private DelegateCommand<string> _removeSelectedPossibilityCommand;
        public DelegateCommand<string> RemoveSelectedPossibilityCommand
        {
            // Created on first access and reused after that, so all bindings share one command
            // instance.
            get { return _removeSelectedPossibilityCommand ?? (_removeSelectedPossibilityCommand = new DelegateCommand<string>(ExecuteRemoveSelectedPossibilityCommand, CanExecuteRemoveSelectedPossibilityCommand)); }
        }

        void ExecuteRemoveSelectedPossibilityCommand(string possibility)
        {
            // Null or empty text and a missing selection are ignored; removing a string that is
            // not in the list changes nothing.
            if (!string.IsNullOrEmpty(possibility) && SelectedMSPFieldObject != null)
            {
                SelectedMSPFieldObject.Possibilities.Remove(possibility);
            }
        }

        /// <summary>
        /// Each can-execute query also stores its answer in CanRemove.
        /// </summary>
        bool CanExecuteRemoveSelectedPossibilityCommand(string possibility)
        {
            CanRemove = GetCanRemove(possibility);
            return CanRemove;
        }

        private DelegateCommand _addNewPossibilityCommand;
        public DelegateCommand AddNewPossibilityCommand
        {
            get { return _addNewPossibilityCommand ?? (_addNewPossibilityCommand = new DelegateCommand(ExecuteAddNewPossibility, CanExecuteAddNewPossibility)); }
        }

        void ExecuteAddNewPossibility()
        {
        }

        bool CanExecuteAddNewPossibility()
        {
            return true;
        }

        /// <summary>
        /// A possibility that is among the field's defaults cannot be removed; any other entry can,
        /// as long as the list is not empty. The custom name loses its parentheses before the
        /// defaults lookup, so "(Cost Code)" becomes "Cost Code", and an empty name stays empty.
        /// </summary>
        private bool GetCanRemove(string possibility)
        {
            string CleanCustomFieldName;
            
            if (SelectedMSPFieldObject == null)
            {
                return false;
            }
            CleanCustomFieldName = SelectedMSPFieldObject.CustomFieldName;
            CleanCustomFieldName = CleanCustomFieldName.Replace("(", "");
            CleanCustomFieldName = CleanCustomFieldName.Replace(")", "");
            
            string[] DefaultPossibilties = FinderAndFilterSettings.GetDefaultPossibilities(SelectedMSPFieldObject.FieldName, CleanCustomFieldName);
            if(DefaultPossibilties.Contains(possibility))
            {
                return false;
            }
            else
            {
                if (SelectedMSPFieldObject.Possibilities.Count != 0)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
        }

        private void PopulateMSPFields()
        {
            // Clears the list first, so each rebuild replaces it instead of appending.
            MSPFields.Clear();

            //POPULATE BASE FIELDS
            MSPFields.Add(CreateMSPField("Name"));
            MSPFields.Add(CreateMSPField("ID"));
            MSPFields.Add(CreateMSPField("Unique ID"));
            MSPFields.Add(CreateMSPField("Contact"));
            MSPFields.Add(CreateMSPField("WBS"));

            //POPULATE DATA FIELDS
            PopulateMSPDataFields(MSPFieldType.Text);
            PopulateMSPDataFields(MSPFieldType.Number);
            PopulateMSPDataFields(MSPFieldType.Date);
        }

        /// <summary>
        /// Each field gets its own new empty possibilities collection, so removing from one leaves
        /// the others unchanged.
        /// </summary>
        private MSPField CreateMSPField(string fieldName)
        {
            MSPField newField = new MSPField
            {
                FieldName = fieldName,
                CustomFieldName = GetParenthesesCustomName(fieldName),
                Possibilities = GetFieldPossibilitiesObsCollection(fieldName)
            };

            return newField;
        }

        private ObservableCollection<string> GetFieldPossibilitiesObsCollection(string fieldName)
        {
            ObservableCollection<string> Possibilities = new ObservableCollection<string>();

            return Possibilities;
        }

        private void PopulateMSPDataFields(MSProjectUtilities.MSPFieldType fieldType)
        {
            //Get the total number of the specified data field type that can be used.
            int FieldCount = 0;
            // Any type other than Text, Number or Date leaves FieldCount at zero and adds nothing.
            switch (fieldType)
            {
                case MSPFieldType.Text:
                    FieldCount = 30;
                    break;
                case MSPFieldType.Number:
                    FieldCount = 20;
                    break;
                case MSPFieldType.Date:
                    FieldCount = 10;
                    break;
            } //FieldType Switch

            //Create the specified number of new MSPFields
            for (int x = 1; x <= FieldCount; x++)
            {
                // Field names come from the enum text plus a number, e.g. Text and 3 give "Text3".
                MSPFields.Add(CreateMSPField(fieldType.ToString() + x.ToString()));
            }
        }

        /// <summary>
        /// Returns the custom name in parentheses, such as "(Cost Code)", or an empty string when
        /// there is none; GetCanRemove strips the parentheses again.
        /// </summary>
        private string GetParenthesesCustomName(string fieldBaseName)
        {
            string FieldCustomName = Extentions.GetFieldCustomName(PrjApp, fieldBaseName);
            if (FieldCustomName != string.Empty) //name only exists if it is different than the base field name
            {
                return "(" + FieldCustomName + ")";
            }
            else
            {
                return FieldCustomName;
            }
        }

        
        #region MSPwindowEvents
        private void PrjApp_WindowDeactivate(Microsoft.Office.Interop.MSProject.Window deactivatedWindow)
        {
            // Refreshes the project state first, so the rebuilt field list matches the project
            // that is now active.
            ActivePrj = PrjApp.ActiveProject;
            ActiveProjectName = PrjApp.ActiveProject.Name;
            // The project summary task is not in the one-based Tasks collection.
            _activeProjectTaskZeroName = PrjApp.ActiveProject.ProjectSummaryTask.Name;
            PopulateMSPFields();
        }

        private void PrjApp_WindowSelectionChange(Window Window, Selection sel, object selType)
        {
            // Same refresh as on window deactivation, run on each selection change.
            ActivePrj = PrjApp.ActiveProject;
            ActiveProjectName = PrjApp.ActiveProject.Name;
            _activeProjectTaskZeroName = PrjApp.ActiveProject.ProjectSummaryTask.Name;
            PopulateMSPFields();
        }
        #endregion
    }

    /// <summary>
    /// One Project field as shown in the list: base name, custom name in parentheses or empty, and
    /// editable possibilities.
    /// </summary>
    public class MSPField
    {
        public string FieldName { get; set; }
        public string CustomFieldName { get; set; }
        public ObservableCollection<string> Possibilities { get; set; }
    }

}
