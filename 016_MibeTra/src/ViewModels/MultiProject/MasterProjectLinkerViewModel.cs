/*
 * Runs a Prism dialog that links handoff tasks across a Microsoft Project master project. The user
 * picks task fields, each pick is saved into the linker's options on the active project, and the
 * user can then run the link, calculate, export a log to Excel and save. The constructor loads the
 * stored settings, fills the field lists, selects the stored fields and only then attaches the
 * change handlers, so the first selections neither save nor raise PromptSave. The link command and
 * the save command both use IsBusy to block each other while one runs.
 */
using Exception = System.Exception;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Prism.Commands;
using Prism.Services.Dialogs;
using CyraVik.Common;
using CyraVik.Common.EPPlusExcelUtilities;
using CyraVik.Common.Forms.ViewModels;
using TalteRo.MultiProject;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace MibeTra.ViewModels.MultiProject
{
    public partial class MasterProjectLinkerViewModel : MSPExcelExportingViewModel, IDialogAware
    {
        public event Action<IDialogResult> RequestClose;

        //========PROPERTIES==========//

        public ObservableCollection<IMSPField> TextFields
        {
            get { return _textFields; }
            set { SetProperty(ref _textFields, value); }
        }

        public ObservableCollection<IMSPField> FlagFields
        {
            get { return _flagFields; }
            set { SetProperty(ref _flagFields, value); }
        }

        public ObservableCollection<IMSPField> DateFields
        {
            get { return _dateFields; }
            set { SetProperty(ref _dateFields, value); }
        }

        public IMSPField SelectedHandoffCodeTextField
        {
            get { return _selectedHandOffCodeTextField; }
            set { SetProperty(ref _selectedHandOffCodeTextField, value); }
        }

        public IMSPField SelectedGiverFlagField
        {
            get { return _selectedGiverFlagField; }
            set { SetProperty(ref _selectedGiverFlagField, value); }
        }

        public IMSPField SelectedReceiverFlagField
        {
            get { return _selectedReceiverFlagField; }
            set { SetProperty(ref _selectedReceiverFlagField, value); }
        }

        public IMSPField SelectedLinkLogField
        {
            get { return _selectedLinkLogField; }
            set { SetProperty(ref _selectedLinkLogField, value); }
        }

        public IMSPField SelectedDateCopyField
        {
            get { return _selectedDateCopyField; }
            set { SetProperty(ref _selectedDateCopyField, value); }
        }
        /// <summary>
        /// Holds BaseOptions and LinkOptions. The selections write into these, and LinkHandoffs
        /// reads them, including the giver and receiver names used in every message.
        /// </summary>
        public IMasterProjectLinker Linker
        {
            get { return _linker; }
            set { SetProperty(ref _linker, value); }
        }
        public bool IsLinking
        {
            get { return _isLinking; }
            set { SetProperty(ref _isLinking, value); }
        }
        /// <summary>
        /// Set to true whenever a field selection is written into the project. It is cleared only
        /// after a save succeeds.
        /// </summary>
        public bool PromptSave
        {
            get { return _promptSave; }

            set { SetProperty(ref _promptSave, value); }
        }
        /// <summary>
        /// Backs IsCalculating, which is true only while CalculateProject runs after the user
        /// agrees to calculate.
        /// </summary>
        private bool _calculatingProject;
        public bool IsCalculating
        {
            get { return _calculatingProject; }

            set { SetProperty(ref _calculatingProject, value); }
        }

        /// <summary>
        /// The order of steps matters: settings are loaded before PopulateFields can match stored
        /// field constants, and the handlers are attached after it.
        /// </summary>
        public MasterProjectLinkerViewModel(IMSPHelper mspHelper, IMasterProjectLinker linker,
            ISSIExcelHelper xlHelper, IAldeTix brasatecApp) : base(mspHelper, xlHelper)
        {
            _textFields = new ObservableCollection<IMSPField>();
            _flagFields = new ObservableCollection<IMSPField>();
            _dateFields = new ObservableCollection<IMSPField>();

            PromptSave = false;
            Title = "Link Handoffs";
            Linker = linker;
            _brasatecApp = brasatecApp;

            // Reads the stored options from the active project. PopulateFields needs them to
            // choose the initial selections.
            Linker.InitializeSettings(_mspHelper.Application.ActiveProject);

            PopulateFields();

            // Link log exports go to the fixed folder Exports\Multi-Project\Link Logs under the
            // application's install directory.
            _exportDirectory = new DirectoryInfo(Path.Combine(brasatecApp.InstallDirectory,
                "Exports", "Multi-Project", "Link Logs"));

            // Attached after PopulateFields. If it were attached earlier, the initial selections
            // would resave the options and set PromptSave as soon as the dialog opened.
            PropertyChanged += MasterProjectLinkerViewModel_PropertyChanged;
            // Any change to LinkOptions saves them straight to the active project, but unlike the
            // field selections this does not set PromptSave. OnDialogClosed detaches this handler.
            Linker.LinkOptions.PropertyChanged += LinkOptions_PropertyChanged;

            // Makes Prism re-check CanExecuteLinkHandoffsCommand each time IsBusy raises a change,
            // so the button turns off while work is running.
            LinkHandoffsCommand.ObservesProperty(() => IsBusy);
        }
        private void LinkOptions_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            Linker.LinkOptions.SaveProperties(_mspHelper.Application.ActiveProject);
        }
        private void MasterProjectLinkerViewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Each selection copies its field constant into the linker options and saves them to
            // the project. That changes the project, so PromptSave is raised to offer a save. A null
            // selection, such as when no field matches the stored one, leaves the option as it is.
            if (e.PropertyName == nameof(SelectedHandoffCodeTextField) && SelectedHandoffCodeTextField != null)
            {
                Linker.BaseOptions.HandoffCodeField = SelectedHandoffCodeTextField.FieldConstant;
                Linker.BaseOptions.SaveProperties(_mspHelper.Application.ActiveProject);
                PromptSave = true;
            }
            if (e.PropertyName == nameof(SelectedGiverFlagField) && SelectedGiverFlagField != null)
            {
                Linker.BaseOptions.GiverFlagField = SelectedGiverFlagField.FieldConstant;
                Linker.BaseOptions.SaveProperties(_mspHelper.Application.ActiveProject);
                PromptSave = true;
            }
            if (e.PropertyName == nameof(SelectedReceiverFlagField) && SelectedReceiverFlagField != null)
            {
                Linker.BaseOptions.ReceiverFlagField = SelectedReceiverFlagField.FieldConstant;
                Linker.BaseOptions.SaveProperties(_mspHelper.Application.ActiveProject);
                PromptSave = true;
            }
            if (e.PropertyName == nameof(SelectedLinkLogField) && SelectedLinkLogField != null)
            {
                Linker.LinkOptions.LinkLogField = SelectedLinkLogField.FieldConstant;
                Linker.LinkOptions.SaveProperties(_mspHelper.Application.ActiveProject);
                PromptSave = true;
            }
            if (e.PropertyName == nameof(SelectedDateCopyField) && SelectedDateCopyField != null)
            {
                Linker.LinkOptions.DateCopyField = SelectedDateCopyField.FieldConstant;
                Linker.LinkOptions.SaveProperties(_mspHelper.Application.ActiveProject);
                PromptSave = true;
            }
        }
        /// <summary>
        /// Gathers task fields of five data types, then sorts them into three lists: Text, Flag,
        /// and Date, which holds Start, then Finish, then Date fields in that order.
        /// </summary>
        private void PopulateFields()
        {
            //Get the MSP fields for this project
            List<IMSPField> fields = new List<IMSPField>();
            fields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Text, PjFieldType.pjTask));
            fields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Flag, PjFieldType.pjTask));
            fields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Start, PjFieldType.pjTask));
            fields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Finish, PjFieldType.pjTask));
            fields.AddRange(_mspHelper.Fields.GetMSPFields(MSPFieldDataType.Date, PjFieldType.pjTask));

            // Clearing first means a repeat call replaces the lists instead of adding duplicates
            // to them.
            TextFields.Clear();
            FlagFields.Clear();
            DateFields.Clear();

            TextFields.AddRange(fields.Where(f => f.DataType == MSPFieldDataType.Text));
            FlagFields.AddRange(fields.Where(f => f.DataType == MSPFieldDataType.Flag));
            DateFields.AddRange(fields.Where(f => f.DataType == MSPFieldDataType.Start));
            DateFields.AddRange(fields.Where(f => f.DataType == MSPFieldDataType.Finish));
            DateFields.AddRange(fields.Where(f => f.DataType == MSPFieldDataType.Date));

            // Each stored constant is matched against its list. If the constant is not in the
            // list, FirstOrDefault gives null and that selection stays empty. The link log field
            // is chosen from the text list and the date copy field from the combined date list.
            SelectedHandoffCodeTextField =
                TextFields.Where(f => f.FieldConstant == Linker.BaseOptions.HandoffCodeField).FirstOrDefault();
            SelectedGiverFlagField =
                FlagFields.Where(f => f.FieldConstant == Linker.BaseOptions.GiverFlagField).FirstOrDefault();
            SelectedReceiverFlagField =
                FlagFields.Where(f => f.FieldConstant == Linker.BaseOptions.ReceiverFlagField).FirstOrDefault();
            SelectedLinkLogField =
                TextFields.Where(f => f.FieldConstant == Linker.LinkOptions.LinkLogField).FirstOrDefault();
            SelectedDateCopyField =
                DateFields.Where(f => f.FieldConstant == Linker.LinkOptions.DateCopyField).FirstOrDefault();

        }

        //========COMMANDS==========//

        public DelegateCommand LinkHandoffsCommand => _linkHandoffsCommand ?? (_linkHandoffsCommand = new DelegateCommand(ExecuteLinkHandoffsCommand, CanExecuteLinkHandoffsCommand));

        /// <summary>
        /// Sets IsBusy and IsLinking, checks that the needed fields can be written, and runs the
        /// link. It then reports one of three outcomes: links made, nothing linked but givers or
        /// receivers missing, or nothing found at all.
        /// </summary>
        private void ExecuteLinkHandoffsCommand()
        {
            IsBusy = true;
            IsLinking = true;
            // Paired with OptimizeEnd at the end of the method. Failures from LinkHandoffs are
            // caught so that a failed link still reaches that call.
            _mspHelper.Optimizer.OptimizeStart(false);

            if (CanWriteToSelectedFields())
            {
                MasterProjectLinkResult result = null;

                try
                {
                    // If LinkHandoffs throws, result stays null and all of the reporting below is
                    // skipped, leaving only the error box.
                    result = Linker.LinkHandoffs(_mspHelper.Application.ActiveProject);
                    IsLinking = false;
                }
                catch (Exception ex)
                {
                    MessageBox.Show($"An error occured while trying to link {Linker.BaseOptions.GiverName.ToString()}s and {Linker.BaseOptions.ReceiverName.ToString()}s,",
                        "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    IsLinking = false;
                    _brasatecApp.Logger.Log(ex.Message);
                    _brasatecApp.Logger.Log(ex.StackTrace);
                }

                if (result != null)
                {
                    // The report and the export offer appear when anything was found, even if no
                    // link was made, for example when only missing givers are present.
                    if (result.FoundLinks.Count > 0 || result.MissingReceivers.Count > 0 || result.MissingGivers.Count > 0)
                    {
                        string msg;
                        if (result.FoundLinks.Count > 0)
                        {
                            // Redraws the upper pane so the new links show without waiting for a
                            // calculation.
                            _mspHelper.Application.RepaintUpperPane();

                            // The user is asked to calculate only if the project was in manual
                            // calculation when the optimizer started. Otherwise the project is
                            // assumed to recalculate by itself.
                            if (_mspHelper.Optimizer.OriginalCalculationState == PjCalculation.pjManual &&
                                MessageBox.Show("You must calculate this project to see the results of the handoff links made. Would you like to calculate the project now?",
                                    "BRASATEC Tools", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                            {
                                IsCalculating = true;
                                // Waits half a second after IsCalculating is set before the
                                // blocking CalculateProject call.
                                System.Threading.Thread.Sleep(500);
                                _mspHelper.Application.CalculateProject();
                                IsCalculating = false;
                            }
                            msg = $"{Linker.BaseOptions.GiverName.ToString()}s and {Linker.BaseOptions.ReceiverName.ToString()}s have been linked!";
                        }
                        else
                        {
                            msg = $"No {Linker.BaseOptions.GiverName.ToString()}s and {Linker.BaseOptions.ReceiverName.ToString()}s were able to be linked";
                        }

                        if (MessageBox.Show($"{msg} Would you like to export the Link Log to Excel?",
                               "BRASATEC Tools", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == System.Windows.Forms.DialogResult.Yes)
                        {
                            // The name is the project name, " Link Log_", the date as
                            // year-month-day without zero padding, then only the minute of the
                            // hour. For example, month 3, day 7 and minute 5 appear as 3, 7 and 5.
                            var fileName = $"{_mspHelper.Application.ActiveProject.NameWithoutExtension()} Link Log_{DateTime.Now.Year}-{DateTime.Now.Month}-{DateTime.Now.Day} {DateTime.Now.Minute}";
                            // Passes all three result lists, each under its own label, to the base
                            // class export.
                            ExportDataToExcel(BuildExportDictionary(result), fileName);
                        }
                    }
                    else
                    {
                        MessageBox.Show($"No {Linker.BaseOptions.GiverName.ToString()}s or {Linker.BaseOptions.ReceiverName.ToString()}s were found in this project. No links have been made. You may need to adjust your handoff options.",
                        "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }

                }
            }
            else
            {
                // Shown when CanWriteToSelectedFields fails. Linking never starts in this case,
                // but the optimizer still ends and IsBusy is still cleared below.
                MessageBox.Show("One or more of the fields selected in the Linking Options Group cannot be written to in this Project. This is likely because of the use of formula(s). Please select a different field(s).",
                "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            _mspHelper.Optimizer.OptimizeEnd();
            IsBusy = false;
        }

        private bool CanExecuteLinkHandoffsCommand()
        {
            return !IsBusy;
        }

        /// <summary>
        /// Checks only the fields whose feature is turned on: the log field when LogLinkNotes is
        /// set and the date field when CopyHandoffDates is set. A missing selection counts as not
        /// writable. The handoff code field and the flag fields are not checked here.
        /// </summary>
        private bool CanWriteToSelectedFields()
        {
            var result = true;
            var proj = _mspHelper.Application.ActiveProject;
            if (Linker.LinkOptions.LogLinkNotes)
            {
                if (SelectedLinkLogField == null || !proj.IsFieldWritable(SelectedLinkLogField.FieldConstant, true))
                {
                    result = false;
                }
            }
            if (Linker.LinkOptions.CopyHandoffDates)
            {
                if (SelectedDateCopyField == null || !proj.IsFieldWritable(SelectedDateCopyField.FieldConstant, true))
                {
                    result = false;
                }
            }

            return result;
        }

        /// <summary>
        /// Created on first access and reused afterwards, like LinkHandoffsCommand.
        /// </summary>
        public DelegateCommand SaveProjectCommand => _saveProjectCommand ?? (_saveProjectCommand = new DelegateCommand(ExecuteSaveProjectCommand, CanExecuteSaveProjectCommand));

        private void ExecuteSaveProjectCommand()
        {
            IsBusy = true;
            try
            {
                // Saves the project through Microsoft Project. This makes the option values stored
                // by the selection handlers permanent.
                _mspHelper.Application.FileSave();
                // Reached only if FileSave did not throw. After a failure, PromptSave stays set so
                // the user can try again.
                PromptSave = false;
            }
            catch (Exception)
            {
                MessageBox.Show("Project file could not be saved. Please try again.", "BRASATEC Tools", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }

            IsBusy = false;
        }

        /// <summary>
        /// Not wired to IsBusy through ObservesProperty, so the button state updates only when
        /// Prism re-checks it for another reason.
        /// </summary>
        private bool CanExecuteSaveProjectCommand()
        {
            return !IsBusy;
        }

        /// <summary>
        /// The keys label the three result lists for the Excel export. The lists are passed as they
        /// are, without being copied.
        /// </summary>
        private Dictionary<string, IEnumerable<object>> BuildExportDictionary(MasterProjectLinkResult linkResult)
        {
            Dictionary<string, IEnumerable<object>> results = new Dictionary<string, IEnumerable<object>>
            {
                { "Found Links", linkResult.FoundLinks },
                { "Missing Givers", linkResult.MissingGivers },
                { "Missing Receivers", linkResult.MissingReceivers }
            };

            return results;
        }

        /// <summary>
        /// The dialog can always close, even while linking or calculating.
        /// </summary>
        public bool CanCloseDialog()
        {
            return true;
        }

        public void OnDialogClosed()
        {
            // Only the LinkOptions handler is detached. The handler on this view model's own
            // PropertyChanged stays attached.
            Linker.LinkOptions.PropertyChanged -= LinkOptions_PropertyChanged;

        }

        public void OnDialogOpened(IDialogParameters parameters)
        {
            // Refreshes the helper's custom field data each time the dialog opens.
            _mspHelper.Fields.RefreshCustomFields();
        }
    }
}
