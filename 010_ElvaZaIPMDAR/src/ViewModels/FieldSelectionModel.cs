/*
 * Holds one bindable field choice for a dropdown: the list of options, the chosen item, a comment
 * and a label, each raising change notification through SetProperty. The constructor sets
 * IsMSPField from the type argument. ResetFieldCommand clears the choice, picking the options' own
 * null marker when the current choice is an IMSPField.
 */
using System.Collections.ObjectModel;
using System.Linq;
using Prism.Commands;
using Prism.Mvvm;
using MSProjectUtilities.Fields;

namespace ElvaZa.IPMDAR.ViewModels
{
	public class FieldSelectionModel<OBJ> : BindableBase
	{
		private ObservableCollection<OBJ> _fieldOptions;

		public ObservableCollection<OBJ> FieldOptions
		{
			get { return _fieldOptions; }
			set { SetProperty(ref _fieldOptions, value); }
		}

		private OBJ _selectedField;

        public OBJ SelectedField
        {
            get { return _selectedField; }
            set { SetProperty(ref _selectedField, value); }
        }

		private string _comments;

		public string Comments
		{
			get { return _comments; }
			set { SetProperty(ref _comments, value); }
		}

		private string _labelName;

		public string LabelName
		{
			get => _labelName;
			set => SetProperty(ref _labelName, value);
		}

		private bool _isMSPField;

		public bool IsMSPField
		{
			get => _isMSPField; set => SetProperty(ref _isMSPField, value);
		}

		public FieldSelectionModel()
		{
			// Compares exact types, so IsMSPField is true only when OBJ is IMSPField itself, not a
			// type that implements it.
			if(typeof(OBJ) == typeof(IMSPField))
			{
				IsMSPField = true;	// sets the drop downs to be IMSPFields
			}
			else
			{
				IsMSPField = false; // sets the drop downs to something else.
			}
		}

		#region Commands

		#region ResetFieldCommand

		private DelegateCommand _resetFieldCommand;

		public DelegateCommand ResetFieldCommand
			=> _resetFieldCommand ?? (_resetFieldCommand = new DelegateCommand(ExecuteResetFieldCommand, CanExecuteResetFieldCommand));

		void ExecuteResetFieldCommand()
		{
			// Tests the runtime value, not OBJ, so a null SelectedField takes the else branch. If
			// no option has IsNull set, FirstOrDefault yields null.
			if (SelectedField is IMSPField)
			{
				// MSProject is actually null so set it to null
				SelectedField	= (OBJ)FieldOptions.Where(f => (f as IMSPField).IsNull).FirstOrDefault();
			} else
			{   // All other fields set it to null
				SelectedField = default(OBJ);
			}
		}

		bool CanExecuteResetFieldCommand()
		{
			return true;
		}

		#endregion

		#endregion
	}
}
