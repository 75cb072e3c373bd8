/*
 * Holds the synchronizer's summarization settings entirely as custom properties of a project.
 * These are the code field, plus a switch and a start/finish field pair for each of the custom,
 * actual and baseline dates. InitializeProperties first adds each property, seeding it from the
 * old registry setting, then reads every property back. SaveProperties writes them out as bools or
 * ints. ConvertOldStartFinishFields turns an old setting, either a number or a field-name list,
 * into a StartFinishFields value.
 */
using MSProjectUtilities;
using Microsoft.Office.Interop.MSProject;
using CyraVik.Common;
using CyraVik.Common.Settings;

namespace TalteRo.MultiProject
{
    public class SynchronizerSummarizationSettings : MultiProjectSettingsClassBase<NewSummarizationSettings, OldSummarizationSettings>
    {
        /// <summary>
        /// Backing fields written through SetProperty; each StartFinishFields value selects a start
        /// and finish field pair.
        /// </summary>
        private bool _summarizeCustomDates;
        private StartFinishFields _getSummaryCustomDatesFrom;
        private StartFinishFields _postSummaryCustomDatesTo;
        private bool _summarizeActualDates;
        private StartFinishFields _postSummaryActualDatesTo;
        private bool _summarizeBaselineDates;
        private StartFinishFields _postSummaryBaselineDatesTo;

        /// <summary>
        /// Task field chosen for the summarization code; InitializeProperties defaults it to
        /// Text11.
        /// </summary>
        public PjField CodeField { get; set; }
        public bool SummarizeCustomDates
        {
            get
            {
                return _summarizeCustomDates;
            }
            set
            {
                SetProperty(ref _summarizeCustomDates, value);
            }
        }
        public StartFinishFields GetSummaryCustomDatesFrom
        {
            get
            {
                return _getSummaryCustomDatesFrom;
            }
            set
            {
                SetProperty(ref _getSummaryCustomDatesFrom, value);
            }
        }
        public StartFinishFields PostSummaryCustomDatesTo
        {
            get
            {
                return _postSummaryCustomDatesTo;
            }
            set
            {
                SetProperty(ref _postSummaryCustomDatesTo, value);
            }
        }
        public bool SummarizeActualDates
        {
            get
            {
                return _summarizeActualDates;
            }
            set
            {
                SetProperty(ref _summarizeActualDates, value);
            }
        }
        public StartFinishFields PostSummaryActualDatesTo
        {
            get
            {
                return _postSummaryActualDatesTo;
            }
            set
            {
                SetProperty(ref _postSummaryActualDatesTo, value);
            }
        }
        public bool SummarizeBaselineDates
        {
            get
            {
                return _summarizeBaselineDates;
            }
            set
            {
                SetProperty(ref _summarizeBaselineDates, value);
            }
        }
        public StartFinishFields PostSummaryBaselineDatesTo
        {
            get
            {
                return _postSummaryBaselineDatesTo;
            }
            set
            {
                SetProperty(ref _postSummaryBaselineDatesTo, value);
            }
        }       

        /// <summary>
        /// No registry path is set and nothing is loaded here; all values arrive through
        /// InitializeProperties.
        /// </summary>
        public SynchronizerSummarizationSettings() : base()
        {
            
        }

        /// <summary>
        /// Eight pairs, one for every setting this class keeps, linking each new name to the old
        /// name it replaces.
        /// </summary>
        protected override void InitializeSettingsValuesDictionary()
        {
            _settingsValuesDictionary.Add(NewSummarizationSettings.BRASATECMultiProjectSync_SummarizationCodeField, OldSummarizationSettings.cboHammockID);
            _settingsValuesDictionary.Add(NewSummarizationSettings.BRASATECMultiProjectSync_SummarizeCustomDates, OldSummarizationSettings.ckHammockOption);
            _settingsValuesDictionary.Add(NewSummarizationSettings.BRASATECMultiProjectSync_GetSummaryCustomDatesFrom, OldSummarizationSettings.cboHammockDatesInSP);
            _settingsValuesDictionary.Add(NewSummarizationSettings.BRASATECMultiProjectSync_PostSummaryCustomDatesTo, OldSummarizationSettings.cboHammockDatesInActiveProject);
            _settingsValuesDictionary.Add(NewSummarizationSettings.BRASATECMultiProjectSync_SummarizeActualDates, OldSummarizationSettings.ckHammockOptionActualDates);
            _settingsValuesDictionary.Add(NewSummarizationSettings.BRASATECMultiProjectSync_PostSummaryActualDatesTo, OldSummarizationSettings.cboActualDatesInSP);
            _settingsValuesDictionary.Add(NewSummarizationSettings.BRASATECMultiProjectSync_SummarizeBaselineDates, OldSummarizationSettings.ckHammockOptionBaselineDates);
            _settingsValuesDictionary.Add(NewSummarizationSettings.BRASATECMultiProjectSync_PostSummaryBaselineDatesTo, OldSummarizationSettings.cboBaselineDatesInSP);
        }

        public override void InitializeProperties(Project prj)
        {
            // Unlike the other settings classes, the code field passes FileProperties as its
            // storage location.
            this.AddCustomFieldPropToProject(prj, NewSummarizationSettings.BRASATECMultiProjectSync_SummarizationCodeField, PjField.pjTaskText11, SettingStorageLocation.FileProperties);

            // Each switch is seeded from its old setting, with false as the default.
            prj.AddCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_SummarizeCustomDates.ToString(), GetOldRegistrySetting<bool>(NewSummarizationSettings.BRASATECMultiProjectSync_SummarizeCustomDates, false));
            // Each field pair is seeded through ConvertOldStartFinishFields with the default
            // passed here: Start_Finish for reading custom dates and Start1_Finish1 for posting
            // them.
            prj.AddCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_GetSummaryCustomDatesFrom.ToString(), (int)ConvertOldStartFinishFields(prj, NewSummarizationSettings.BRASATECMultiProjectSync_GetSummaryCustomDatesFrom, StartFinishFields.Start_Finish));
            prj.AddCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_PostSummaryCustomDatesTo.ToString(), (int)ConvertOldStartFinishFields(prj, NewSummarizationSettings.BRASATECMultiProjectSync_PostSummaryCustomDatesTo, StartFinishFields.Start1_Finish1));

            prj.AddCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_SummarizeActualDates.ToString(), GetOldRegistrySetting<bool>(NewSummarizationSettings.BRASATECMultiProjectSync_SummarizeActualDates, false));
            // Actual dates post to ActualStart_ActualFinish by default.
            prj.AddCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_PostSummaryActualDatesTo.ToString(), (int)ConvertOldStartFinishFields(prj, NewSummarizationSettings.BRASATECMultiProjectSync_PostSummaryActualDatesTo, StartFinishFields.ActualStart_ActualFinish));

            prj.AddCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_SummarizeBaselineDates.ToString(), GetOldRegistrySetting<bool>(NewSummarizationSettings.BRASATECMultiProjectSync_SummarizeBaselineDates, false));
            // Baseline dates post to BaselineStart_BaselineFinish by default.
            prj.AddCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_PostSummaryBaselineDatesTo.ToString(), (int)ConvertOldStartFinishFields(prj, NewSummarizationSettings.BRASATECMultiProjectSync_PostSummaryBaselineDatesTo, StartFinishFields.BaselineStart_BaselineFinish));

            // Every property is added above before any is read, so each read sees either the
            // seeded value or one saved earlier.
            CodeField = (PjField)prj.GetCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_SummarizationCodeField.ToString(), (int)PjField.pjTaskText11);
            SummarizeCustomDates = prj.GetCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_SummarizeCustomDates.ToString(), false);
            GetSummaryCustomDatesFrom = (StartFinishFields)prj.GetCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_GetSummaryCustomDatesFrom.ToString(), (int)StartFinishFields.Start_Finish);
            PostSummaryCustomDatesTo = (StartFinishFields)prj.GetCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_PostSummaryCustomDatesTo.ToString(), (int)StartFinishFields.Start1_Finish1);
            SummarizeActualDates = prj.GetCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_SummarizeActualDates.ToString(), false);
            PostSummaryActualDatesTo = (StartFinishFields)prj.GetCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_PostSummaryActualDatesTo.ToString(), (int)StartFinishFields.ActualStart_ActualFinish);
            SummarizeBaselineDates = prj.GetCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_SummarizeBaselineDates.ToString(), false);
            PostSummaryBaselineDatesTo = (StartFinishFields)prj.GetCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_PostSummaryBaselineDatesTo.ToString(), (int)StartFinishFields.ActualStart_ActualFinish);
        }

        public override void SaveProperties(Project prj)
        {
            // Field choices and enums are stored as ints and cast back in InitializeProperties;
            // switches are stored as bools.
            prj.SetCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_SummarizationCodeField.ToString(), (int)CodeField);

            prj.SetCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_SummarizeCustomDates.ToString(), SummarizeCustomDates);
            prj.SetCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_GetSummaryCustomDatesFrom.ToString(), (int)GetSummaryCustomDatesFrom);
            prj.SetCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_PostSummaryCustomDatesTo.ToString(), (int)PostSummaryCustomDatesTo);
            
            prj.SetCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_SummarizeActualDates.ToString(), SummarizeActualDates);
            prj.SetCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_PostSummaryActualDatesTo.ToString(), (int)PostSummaryActualDatesTo);
            
            prj.SetCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_SummarizeBaselineDates.ToString(), SummarizeBaselineDates);
            prj.SetCustomProperty(NewSummarizationSettings.BRASATECMultiProjectSync_PostSummaryBaselineDatesTo.ToString(), (int)PostSummaryBaselineDatesTo);
        }

        /// <summary>
        /// A numeric string is cast directly. Any other string is split on commas and only its
        /// first token is looked up as a task field name, so "Start2,Finish2" gives pjTaskStart2
        /// and then Start2_Finish2. The default is passed to the old-setting read as its number
        /// string, so that fallback parses straight back to defaultValue.
        /// </summary>
        private StartFinishFields ConvertOldStartFinishFields(Project prj, NewSummarizationSettings newSettingName, StartFinishFields defaultValue)
        {
            // This stays the result when the name lookup succeeds but matches none of the start
            // fields below, rather than defaultValue.
            StartFinishFields retval = StartFinishFields.Start_Finish;
            string oldSetting = GetOldRegistrySetting<string>(newSettingName, ((int)defaultValue).ToString());
            int customStartFinish;
            // A number is cast without a range check, so an integer that matches no member passes
            // through unchanged.
            if (int.TryParse(oldSetting, out customStartFinish))
            {
                retval = (StartFinishFields)customStartFinish;
            }
            else
            {
                // A string without a comma gives a one-element array, so index 0 always exists.
                string[] customStartFinishTokens = oldSetting.Split(',');
                bool found;
                // Placeholder for the lookup result; it is compared only when found is true.
                PjField getSummaryCustomDatesFieldChars = 0;
                try
                {
                    // Any exception from the field-name lookup lands in the catch, which returns
                    // defaultValue.
                    getSummaryCustomDatesFieldChars = prj.GetApplication().FieldNameToFieldConstant2(customStartFinishTokens[0], PjFieldType.pjTask);
                    found = true;
                }
                catch
                {
                    found = false;
                    retval = defaultValue;
                }
                // The constants checked are distinct, so at most one branch assigns; only start
                // fields are matched, so a finish or other field name leaves Start_Finish.
                if (found)
                {
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskStart) { retval = StartFinishFields.Start_Finish; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskStart1) { retval = StartFinishFields.Start1_Finish1; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskStart2) { retval = StartFinishFields.Start2_Finish2; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskStart3) { retval = StartFinishFields.Start3_Finish3; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskStart4) { retval = StartFinishFields.Start4_Finish4; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskStart5) { retval = StartFinishFields.Start5_Finish5; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskStart6) { retval = StartFinishFields.Start6_Finish6; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskStart7) { retval = StartFinishFields.Start7_Finish7; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskStart8) { retval = StartFinishFields.Start8_Finish8; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskStart9) { retval = StartFinishFields.Start9_Finish9; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskStart10) { retval = StartFinishFields.Start10_Finish10; }
                    // Actual and baseline start fields map to their own pairs, including baselines
                    // one through ten.
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskActualStart) { retval = StartFinishFields.ActualStart_ActualFinish; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskBaselineStart) { retval = StartFinishFields.BaselineStart_BaselineFinish; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskBaseline1Start) { retval = StartFinishFields.Baseline1Start_Baseline1Finish; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskBaseline2Start) { retval = StartFinishFields.Baseline2Start_Baseline2Finish; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskBaseline3Start) { retval = StartFinishFields.Baseline3Start_Baseline3Finish; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskBaseline4Start) { retval = StartFinishFields.Baseline4Start_Baseline4Finish; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskBaseline5Start) { retval = StartFinishFields.Baseline5Start_Baseline5Finish; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskBaseline6Start) { retval = StartFinishFields.Baseline6Start_Baseline6Finish; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskBaseline7Start) { retval = StartFinishFields.Baseline7Start_Baseline7Finish; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskBaseline8Start) { retval = StartFinishFields.Baseline8Start_Baseline8Finish; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskBaseline9Start) { retval = StartFinishFields.Baseline9Start_Baseline9Finish; }
                    if (getSummaryCustomDatesFieldChars == PjField.pjTaskBaseline10Start) { retval = StartFinishFields.Baseline10Start_Baseline10Finish; }
                }
            }
            return retval;
        }
    }
}
