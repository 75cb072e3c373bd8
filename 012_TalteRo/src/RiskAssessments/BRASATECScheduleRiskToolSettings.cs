/*
 * Holds the settings for schedule risk analysis. They say which Microsoft Project task fields
 * carry the best, worst and most-likely durations, the risk and opportunity data and the
 * correlation data, plus run options such as the iteration count and the distribution modes. Each
 * persisted property has a SettingStorage attribute naming its key, default and type, and
 * reflection over those attributes drives all storage: one key lives in the registry and the rest
 * are custom properties of the bound project. ChangeProject binds a project, then migrates legacy
 * custom properties, makes sure every key exists with its default, and loads the stored values
 * into the properties. From then on, each property change is written straight back to its store by
 * the PropertyChanged handler.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Reflection;
using MSProjectUtilities;
using MSP = Microsoft.Office.Interop.MSProject;
using Prism.Mvvm;
using CyraVik.Common.Registry;
using CyraVik.Common.Settings;
using Newtonsoft.Json;

namespace TalteRo.RiskAssessments
{
    /// <summary>
    /// Inherits BindableBase so that SetProperty raises PropertyChanged, which is the hook that
    /// saves every change.
    /// </summary>
    public class BRASATECScheduleRiskToolSettings : BindableBase, IDisposable
    {
        private MSP.PjField _bestCaseDurationField;
        /// <summary>
        /// The key comes from nameof on the private enum, so the stored key is the enum member's
        /// text, and renaming a member changes which key is read from existing files.
        /// </summary>
        [SettingStorage(SettingStorageLocation.FileProperties, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_BCDurationField), MSP.PjField.pjTaskDuration2, typeof(MSP.PjField))]
        public MSP.PjField BestCaseDurationField
        {
            get => _bestCaseDurationField;
            set => SetProperty(ref _bestCaseDurationField, value);
        }

        private MSP.PjField _worstCaseDurationField;
        [SettingStorage(SettingStorageLocation.FileProperties, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_WCDurationField), MSP.PjField.pjTaskDuration3, typeof(MSP.PjField))]
        public MSP.PjField WorstCaseDurationField
        {
            get => _worstCaseDurationField;
            set => SetProperty(ref _worstCaseDurationField, value);
        }

        private MSP.PjField _keyEventFlagField;
        [SettingStorage(SettingStorageLocation.FileProperties, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_KeyEventFlagField), MSP.PjField.pjTaskFlag10, typeof(MSP.PjField))]
        public MSP.PjField KeyEventFlagField
        {
            get => _keyEventFlagField;
            set => SetProperty(ref _keyEventFlagField, value);
        }

        private MSP.PjField _ro_IDField;
        [SettingStorage(SettingStorageLocation.FileProperties, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_ROIDField), MSP.PjField.pjTaskText1, typeof(MSP.PjField))]
        public MSP.PjField RO_IDField
        {
            get => _ro_IDField;
            set => SetProperty(ref _ro_IDField, value);
        }

        private MSP.PjField _ro_ImpactDurationField;
        [SettingStorage(SettingStorageLocation.FileProperties, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_ROImpactDurationField), MSP.PjField.pjTaskDuration4, typeof(MSP.PjField))]
        public MSP.PjField RO_ImpactDurationField
        {
            get => _ro_ImpactDurationField;
            set => SetProperty(ref _ro_ImpactDurationField, value);
        }

        private MSP.PjField _riskFactorField;
        [SettingStorage(SettingStorageLocation.FileProperties, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_RiskFactorField), MSP.PjField.pjTaskNumber10, typeof(MSP.PjField))]
        public MSP.PjField RiskFactorField
        {
            get => _riskFactorField;
            set => SetProperty(ref _riskFactorField, value);
        }


        private MSP.PjField _mostLikelyDurationField;
        /// <summary>
        /// The default is the task's remaining duration field, not a spare duration field like the
        /// best-case and worst-case settings use.
        /// </summary>
        [SettingStorage(SettingStorageLocation.FileProperties, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_MLDurationField), MSP.PjField.pjTaskRemainingDuration, typeof(MSP.PjField))]
        public MSP.PjField MostLikelyDurationField
        {
            get => _mostLikelyDurationField;
            set => SetProperty(ref _mostLikelyDurationField, value);
        }

        private MSP.PjField _ro_ProbabilityField;
        [SettingStorage(SettingStorageLocation.FileProperties, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_ROProbabilityField), MSP.PjField.pjTaskNumber2, typeof(MSP.PjField))]
        public MSP.PjField RO_ProbabilityField
        {
            get => _ro_ProbabilityField;
            set => SetProperty(ref _ro_ProbabilityField, value);
        }

        private RiskOrOpportunityOccuranceMode _roOccuranceMode;
        /// <summary>
        /// Stored as an enum here, while legacy files held a bool; ConvertOld_RO_OccuranceMode
        /// translates the old form.
        /// </summary>
        [SettingStorage(SettingStorageLocation.FileProperties, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_ROOccuranceMode), RiskOrOpportunityOccuranceMode.RandomEachIteration, typeof(RiskOrOpportunityOccuranceMode))]
        public RiskOrOpportunityOccuranceMode RO_OccuranceMode
        {
            get => _roOccuranceMode;
            set => SetProperty(ref _roOccuranceMode, value);
        }

        private CommonRiskOrOpportunityBehavior _commonRO_Behavior;
        /// <summary>
        /// Has no SettingStorage attribute, so it is never set up, loaded or saved, and the change
        /// handler returns early for it.
        /// </summary>
        public CommonRiskOrOpportunityBehavior CommonRO_Behavior
        {
            get => _commonRO_Behavior;
            set => SetProperty(ref _commonRO_Behavior, value);
        }

        private MSP.PjField _distributionModeField;
        [SettingStorage(SettingStorageLocation.FileProperties, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_DistributionModeField), 0, typeof(MSP.PjField))]
        public MSP.PjField DistributionModeField
        {
            get => _distributionModeField;
            set => SetProperty(ref _distributionModeField, value);
        }

        private DistributionModeType _defaultDurationDistributionMode;
        [SettingStorage(SettingStorageLocation.FileProperties, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_DefaultDistributionMode), DistributionModeType.Triangular, typeof(DistributionModeType))]
        public DistributionModeType DefaultDurationDistributionMode
        {
            get => _defaultDurationDistributionMode;
            set => SetProperty(ref _defaultDurationDistributionMode, value);
        }

        private bool _includeRisksAndOpportuntitiesInAnalyses;
        [SettingStorage(SettingStorageLocation.FileProperties, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_IncludeROsInAnalyses), false, typeof(bool))]
        public bool IncludeRisksAndOpportunitiesInAnalyses
        {
            get => _includeRisksAndOpportuntitiesInAnalyses;
            set => SetProperty(ref _includeRisksAndOpportuntitiesInAnalyses, value);
        }


        private ObservableCollection<RiskFactorMultiplier> _riskFactorMultipliers;
        /// <summary>
        /// The default is JSON text with the same five entries as DefaultRiskFactors, each
        /// multiplier kept as a string; for example, ID 1 gives best case 0.5 and worst case 1.1.
        /// </summary>
        [SettingStorage(SettingStorageLocation.FileProperties, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_RiskFactorMultipliers), 
            "[{\"RiskFactorID\":\"1\",\"BestCaseMultiplier\":\"0.5\",\"WorstCaseMultiplier\":\"1.1\"},{\"RiskFactorID\":\"2\",\"BestCaseMultiplier\":\"0.6\",\"WorstCaseMultiplier\":\"1.2\"},{\"RiskFactorID\":\"3\",\"BestCaseMultiplier\":\"0.7\",\"WorstCaseMultiplier\":\"1.3\"},{\"RiskFactorID\":\"4\",\"BestCaseMultiplier\":\"0.8\",\"WorstCaseMultiplier\":\"1.4\"},{\"RiskFactorID\":\"5\",\"BestCaseMultiplier\":\"0.9\",\"WorstCaseMultiplier\":\"1.5\"}]",
            typeof(ObservableCollection<RiskFactorMultiplier>))]
        public ObservableCollection<RiskFactorMultiplier> RiskFactorMultipliers
        {
            get => _riskFactorMultipliers;
            set => SetProperty(ref _riskFactorMultipliers, value);
        }

        private MSPSelectionOption _riskFactorCalculationOption;
        [SettingStorage(SettingStorageLocation.FileProperties, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_RiskFactorCalulationOption), MSPSelectionOption.SelectedTasks, typeof(MSPSelectionOption))]
        public MSPSelectionOption RiskFactorCalulationOption
        {
            get => _riskFactorCalculationOption;
            set => SetProperty(ref _riskFactorCalculationOption, value);
        }

        private Dictionary<DistributionModeType, string> _taskDistributionModeMap;
        /// <summary>
        /// The default is JSON text, which becomes a dictionary either through the storage helper
        /// or, if assigning fails, through the fallback in GetSettings.
        /// </summary>
        [SettingStorage(SettingStorageLocation.FileProperties, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_TaskDistributionModeMap),
            "{\"0\":\"Triangular\",\"1\":\"BetaPERT\",\"2\":\"Normal\",\"3\":\"Uniform\"}",
            typeof(Dictionary<DistributionModeType, string>))]
        public Dictionary<DistributionModeType, string> TaskDistributionModeMap
        {
            get => _taskDistributionModeMap;
            set => SetProperty(ref _taskDistributionModeMap, value);
        }

        private int _sraIterations;
        /// <summary>
        /// The number of simulation iterations, 5000 unless the file holds another value.
        /// </summary>
        [SettingStorage(SettingStorageLocation.FileProperties, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_SRAIterations), 5000, typeof(int))]
        public int SRAIterations
        {
            get => _sraIterations;
            set => SetProperty(ref _sraIterations, value);
        }

        private bool _roundRiskFactorDurations;
        /// <summary>
        /// The only setting stored in the registry rather than in the project, so its value is
        /// shared by every project opened rather than travelling with a file.
        /// </summary>
        [SettingStorage(SettingStorageLocation.Registry, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_RoundRiskFactorDurations), true, typeof(bool))]
        public bool RoundRiskFactorDurations
        {
            get => _roundRiskFactorDurations;
            set => SetProperty(ref _roundRiskFactorDurations, value);
        }

        private bool _includeCorrelationInSRA;
        /// <summary>
        /// Correlation is off by default; the two fields below name where each task's correlation
        /// code and coefficient are read from.
        /// </summary>
        [SettingStorage(SettingStorageLocation.FileProperties, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_IncludeCorrelationsInSRA), false, typeof(bool))]
        public bool IncludeCorrelationInSRA
        {
            get => _includeCorrelationInSRA;
            set => SetProperty(ref _includeCorrelationInSRA, value);
        }

        private MSP.PjField _correlationCodeField;
        [SettingStorage(SettingStorageLocation.FileProperties, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_CorrelationCodeField), MSP.PjField.pjTaskText11, typeof(MSP.PjField))]
        public MSP.PjField CorrelationCodeField
        {
            get => _correlationCodeField;
            set => SetProperty(ref _correlationCodeField, value);
        }

        private MSP.PjField _correlationCoefficientField;
        [SettingStorage(SettingStorageLocation.FileProperties, nameof(ScheduleRiskToolSettingName.BRASATEC_SR_CorrelationCoefficientField), MSP.PjField.pjTaskNumber6, typeof(MSP.PjField))]
        public MSP.PjField CorrelationCoefficientField
        {
            get => _correlationCoefficientField;
            set => SetProperty(ref _correlationCoefficientField, value);
        }


        /// <summary>
        /// The registry key that holds registry-located settings; SetupSettings, GetSettings and
        /// the change handler all use it.
        /// </summary>
        private string _regPath = SSIRegistryHelper.Paths.SSIMSProjectBasePath + "\\Default Settings\\Default Schedule Risk Tool Settings";

        /// <summary>
        /// The project whose custom properties back the file-located settings; it is null until
        /// ChangeProject runs and again after Dispose.
        /// </summary>
        private MSP.Project _prj = null;

        public BRASATECScheduleRiskToolSettings()
        {
            // Subscribing here means every later SetProperty that changes a value, including the
            // assignments made while loading in GetSettings, triggers a save.
            PropertyChanged += BRASATECScheduleRiskToolSettings_PropertyChanged;
        }

        /// <summary>
        /// Persists one changed property by finding its SettingStorage attribute through the
        /// property name and writing the new value to the location the attribute names.
        /// </summary>
        private void BRASATECScheduleRiskToolSettings_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // A name with no matching public property, or a property with no attribute, is
            // ignored, so unpersisted properties like CommonRO_Behavior can change freely.
            var prop = GetType().GetProperty(e.PropertyName);
            if (prop == null)
            {
                return;
            }
            var attrib = prop.GetCustomAttribute<SettingStorageAttribute>();
            if (attrib == null)
            {
                return;
            }
            if (attrib.Location == SettingStorageLocation.FileProperties)
            {
                // Writes the current value under the attribute's key on the bound project, so
                // ChangeProject must have set _prj first.
                _prj.SetCustomProperty(attrib.Name, prop.GetValue(this));
            }
            else if (attrib.Location == SettingStorageLocation.Registry)
            {
                // Registry-located settings are saved under the fixed _regPath, whichever project
                // is bound.
                RegistryHelper.SaveRegistryKeyValue(_regPath, attrib.Name, prop.GetValue(this));
            }
        }
        

        /// <summary>
        /// The entry point for binding a project; calling it again with the same instance does
        /// nothing, so settings are neither reconverted nor reloaded.
        /// </summary>
        public void ChangeProject(MSP.Project prj)
        {
            if (_prj == prj)
            {
                return;
            }
            _prj = prj;
            // The order matters: legacy values are moved under the new key names first, then
            // missing keys are created with their attribute defaults, and only then are values
            // read into the properties.
            ConvertOldSettings();
            SetupSettings();
            GetSettings();
        }

        /// <summary>
        /// Ensures each attributed setting has a stored entry, creating it with the attribute
        /// default either in the project's custom properties or under _regPath.
        /// </summary>
        private void SetupSettings()
        {
            foreach (var prop in GetType().GetProperties().ToList())
            {
                var attrib = prop.GetCustomAttribute<SettingStorageAttribute>();
                if (attrib != null)
                {
                    if (attrib.Location == SettingStorageLocation.FileProperties)
                    {
                        _prj.AddCustomProperty(attrib.Name, attrib.DefaultValue);
                    }
                    else if (attrib.Location == SettingStorageLocation.Registry)
                    {
                        RegistryHelper.CreateRegistryKey(_regPath, attrib.Name, attrib.DefaultValue);
                    }
                }
            }
        }

        /// <summary>
        /// Reads each attributed setting from its store, passing the default and the target type so
        /// the helper can convert the value, then assigns it to the property.
        /// </summary>
        private void GetSettings()
        {
            foreach (var prop in GetType().GetProperties().ToList())
            {
                var attrib = prop.GetCustomAttribute<SettingStorageAttribute>();

                if (attrib != null)
                {
                    object res;
                    if (attrib.Location == SettingStorageLocation.FileProperties)
                    {
                        res = _prj.GetCustomProperty(attrib.Name, attrib.DefaultValue, attrib.ValueType);
                    }
                    else if (attrib.Location == SettingStorageLocation.Registry)
                    {
                        res = RegistryHelper.GetRegistryKeyValue(_regPath, attrib.Name, attrib.DefaultValue, attrib.ValueType);
                    }
                    else
                    {
                        // A location other than these two leaves the property untouched.
                        continue;
                    }
                    // SetValue fails when the stored value can't be assigned to the property type,
                    // and the catch then applies the attribute default instead.
                    try
                    {
                        prop.SetValue(this, res);
                    } catch (Exception)
                    {
                        // For types the IsComplexObject check flags, the default is JSON text and
                        // is deserialized into the property type, for example the multiplier JSON
                        // into an ObservableCollection; other types take the default value as it
                        // is.
                        if (attrib.ValueType.IsComplexObject())
                        {
                            var deserDefaultValue = JsonConvert.DeserializeObject(attrib.DefaultValue.ToString(), attrib.ValueType);
                            prop.SetValue(this, deserDefaultValue);
                        } else
                        {
                            prop.SetValue(this, attrib.DefaultValue);
                        }
                    }
                }
            }
            // A loaded multiplier list that matches this exact set of five is replaced with
            // DefaultRiskFactors. Here the best-case values fall 0.5, 0.4, 0.3, 0.2, 0.1 and the
            // worst-case values rise 1.1 to 1.5, while the defaults' best-case values rise 0.5 to
            // 0.9. Any other list, including one of a different length, is kept.
            if (RiskFactorMultipliers.Count == 5 && 
                RiskFactorMultipliers[0].RiskFactorID == "1" && RiskFactorMultipliers[0].BestCaseMultiplier == "0.5" && RiskFactorMultipliers[0].WorstCaseMultiplier == "1.1" &&
                RiskFactorMultipliers[1].RiskFactorID == "2" && RiskFactorMultipliers[1].BestCaseMultiplier == "0.4" && RiskFactorMultipliers[1].WorstCaseMultiplier == "1.2" && 
                RiskFactorMultipliers[2].RiskFactorID == "3" && RiskFactorMultipliers[2].BestCaseMultiplier == "0.3" && RiskFactorMultipliers[2].WorstCaseMultiplier == "1.3" &&
                RiskFactorMultipliers[3].RiskFactorID == "4" && RiskFactorMultipliers[3].BestCaseMultiplier == "0.2" && RiskFactorMultipliers[3].WorstCaseMultiplier == "1.4" &&
                RiskFactorMultipliers[4].RiskFactorID == "5" && RiskFactorMultipliers[4].BestCaseMultiplier == "0.1" && RiskFactorMultipliers[4].WorstCaseMultiplier == "1.5")
            {
                // Assigning a new collection goes through SetProperty, so the replacement is also
                // saved back to the project.
                RiskFactorMultipliers = new ObservableCollection<RiskFactorMultiplier>(DefaultRiskFactors());
            }
        }

        /// <summary>
        /// Custom property names found in earlier files; each member's ToString text is the key
        /// looked up and deleted during conversion.
        /// </summary>
        private enum LegacyScheduleRiskToolSettingName
        {
            SraTaskFlag,
            SraBC,
            SraWC,
            SraML,
            SraRiskFactorField,
            RiskRegTasks,
            RiskRegId,
            RiskRegDur,
            RiskRegProb,
            RiskOccuranceEachIter,
            SraBCDurs,
            SraWCDurs
        }

        /// <summary>
        /// Key names for the current settings; each member's text is the stored key for its
        /// property.
        /// </summary>
        private enum ScheduleRiskToolSettingName
        {
            BRASATEC_SR_KeyEventFlagField,
            BRASATEC_SR_BCDurationField,
            BRASATEC_SR_WCDurationField,
            BRASATEC_SR_MLDurationField,
            BRASATEC_SR_RiskFactorField,
            BRASATEC_SR_ROIDField,
            BRASATEC_SR_ROImpactDurationField,
            BRASATEC_SR_ROProbabilityField,
            BRASATEC_SR_ROOccuranceMode,
            BRASATEC_SR_DistributionModeField,
            BRASATEC_SR_DefaultDistributionMode,
            BRASATEC_SR_IncludeROsInAnalyses,
            BRASATEC_SR_RiskFactorCalulationOption,
            BRASATEC_SR_RiskFactorMultipliers,
            BRASATEC_SR_TaskDistributionModeMap,
            BRASATEC_SR_SRAIterations,
            BRASATEC_SR_RoundRiskFactorDurations,
            BRASATEC_SR_IncludeCorrelationsInSRA, 
            BRASATEC_SR_CorrelationCodeField,
            BRASATEC_SR_CorrelationCoefficientField
        }

        /// <summary>
        /// Pairs each legacy key with its replacement. RiskOccuranceEachIter is listed even though
        /// its own method converts it, because its value type changes. SraBCDurs and SraWCDurs have
        /// no entry because the two lists merge into one multiplier list.
        /// </summary>
        private Dictionary<LegacyScheduleRiskToolSettingName, ScheduleRiskToolSettingName> OldSettingToNewSettingMap()
        {
            Dictionary<LegacyScheduleRiskToolSettingName, ScheduleRiskToolSettingName> oldSettingToNewSettingMap = new Dictionary<LegacyScheduleRiskToolSettingName, ScheduleRiskToolSettingName>()
            {
                { LegacyScheduleRiskToolSettingName.SraTaskFlag,        ScheduleRiskToolSettingName.BRASATEC_SR_KeyEventFlagField },
                { LegacyScheduleRiskToolSettingName.SraBC,              ScheduleRiskToolSettingName.BRASATEC_SR_BCDurationField },
                { LegacyScheduleRiskToolSettingName.SraWC,              ScheduleRiskToolSettingName.BRASATEC_SR_WCDurationField },
                { LegacyScheduleRiskToolSettingName.SraML,              ScheduleRiskToolSettingName.BRASATEC_SR_MLDurationField },
                { LegacyScheduleRiskToolSettingName.SraRiskFactorField, ScheduleRiskToolSettingName.BRASATEC_SR_RiskFactorField },
                { LegacyScheduleRiskToolSettingName.RiskRegId,          ScheduleRiskToolSettingName.BRASATEC_SR_ROIDField },
                { LegacyScheduleRiskToolSettingName.RiskRegDur,         ScheduleRiskToolSettingName.BRASATEC_SR_ROImpactDurationField },
                { LegacyScheduleRiskToolSettingName.RiskRegProb,        ScheduleRiskToolSettingName.BRASATEC_SR_ROProbabilityField },
                { LegacyScheduleRiskToolSettingName.RiskRegTasks,       ScheduleRiskToolSettingName.BRASATEC_SR_IncludeROsInAnalyses },
                { LegacyScheduleRiskToolSettingName.RiskOccuranceEachIter, ScheduleRiskToolSettingName.BRASATEC_SR_ROOccuranceMode}
            };
            return oldSettingToNewSettingMap;
        }

        /// <summary>
        /// The reverse of the legacy pairing, covering the same keys except RiskRegTasks.
        /// </summary>
        private Dictionary<ScheduleRiskToolSettingName, LegacyScheduleRiskToolSettingName> NewSettingToOldSettingMap()
        {
            Dictionary<ScheduleRiskToolSettingName, LegacyScheduleRiskToolSettingName> newSettingToOldSettingMap = new Dictionary<ScheduleRiskToolSettingName, LegacyScheduleRiskToolSettingName>()
            {
                { ScheduleRiskToolSettingName.BRASATEC_SR_KeyEventFlagField,        LegacyScheduleRiskToolSettingName.SraTaskFlag },
                { ScheduleRiskToolSettingName.BRASATEC_SR_BCDurationField,              LegacyScheduleRiskToolSettingName.SraBC },
                { ScheduleRiskToolSettingName.BRASATEC_SR_WCDurationField,              LegacyScheduleRiskToolSettingName.SraWC },
                { ScheduleRiskToolSettingName.BRASATEC_SR_MLDurationField,              LegacyScheduleRiskToolSettingName.SraML },
                { ScheduleRiskToolSettingName.BRASATEC_SR_RiskFactorField, LegacyScheduleRiskToolSettingName.SraRiskFactorField },
                { ScheduleRiskToolSettingName.BRASATEC_SR_ROIDField,          LegacyScheduleRiskToolSettingName.RiskRegId },
                { ScheduleRiskToolSettingName.BRASATEC_SR_ROImpactDurationField,         LegacyScheduleRiskToolSettingName.RiskRegDur },
                { ScheduleRiskToolSettingName.BRASATEC_SR_ROProbabilityField,        LegacyScheduleRiskToolSettingName.RiskRegProb },
                { ScheduleRiskToolSettingName.BRASATEC_SR_ROOccuranceMode, LegacyScheduleRiskToolSettingName.RiskOccuranceEachIter }
            };
            return newSettingToOldSettingMap;
        }

        /// <summary>
        /// Migrates a project saved with the legacy key names; ChangeProject calls it right after
        /// binding the project.
        /// </summary>
        public void ConvertOldSettings()
        {
            // The legacy SraTaskFlag property serves as the marker; ConvertSimpleOldSettings
            // deletes it, so once a project is converted, later calls return here.
            if (_prj == null || !_prj.DoesCustomPropertyExist(LegacyScheduleRiskToolSettingName.SraTaskFlag.ToString()))
            {
                return;
            }
            ConvertSimpleOldSettings();
            ConvertOldRiskRankingMultiplierSettings();
            // Runs on its own because only this method turns the legacy bool into the enum that
            // the new key expects.
            ConvertOld_RO_OccuranceMode();
        }

        /// <summary>
        /// Copies each simple legacy value to its new key and deletes the old key. The third
        /// argument is the fallback if the legacy property is missing, and it also fixes the type
        /// the value is read as.
        /// </summary>
        private void ConvertSimpleOldSettings()
        {
            var OldSettingToNewSettingMap = this.OldSettingToNewSettingMap();

            ConvertOldSetting(OldSettingToNewSettingMap, LegacyScheduleRiskToolSettingName.SraTaskFlag, MSP.PjField.pjTaskFlag10);
            ConvertOldSetting(OldSettingToNewSettingMap, LegacyScheduleRiskToolSettingName.SraBC, MSP.PjField.pjTaskDuration2);
            ConvertOldSetting(OldSettingToNewSettingMap, LegacyScheduleRiskToolSettingName.SraWC, MSP.PjField.pjTaskDuration3);
            ConvertOldSetting(OldSettingToNewSettingMap, LegacyScheduleRiskToolSettingName.SraML, MSP.PjField.pjTaskRemainingDuration);
            // These fallbacks are legacy defaults and can differ from the attribute defaults:
            // pjTaskNumber1 here against pjTaskNumber10 on RiskFactorField, and pjTaskText5
            // against pjTaskText1 for the ID field.
            ConvertOldSetting(OldSettingToNewSettingMap, LegacyScheduleRiskToolSettingName.SraRiskFactorField, MSP.PjField.pjTaskNumber1);
            ConvertOldSetting(OldSettingToNewSettingMap, LegacyScheduleRiskToolSettingName.RiskRegId, MSP.PjField.pjTaskText5);
            ConvertOldSetting(OldSettingToNewSettingMap, LegacyScheduleRiskToolSettingName.RiskRegDur, MSP.PjField.pjTaskDuration4);
            ConvertOldSetting(OldSettingToNewSettingMap, LegacyScheduleRiskToolSettingName.RiskRegProb, MSP.PjField.pjTaskNumber2);
            // Read as a bool with fallback false and stored under the IncludeROsInAnalyses key.
            ConvertOldSetting(OldSettingToNewSettingMap, LegacyScheduleRiskToolSettingName.RiskRegTasks, false);
        }

        /// <summary>
        /// Translates the legacy bool: true, which is also the fallback when the key is missing,
        /// becomes RandomEachIteration, and false becomes ExactPercentageOverall; the enum is
        /// written and the old key removed.
        /// </summary>
        private void ConvertOld_RO_OccuranceMode()
        {
            var newValue = _prj.GetCustomProperty<bool>(LegacyScheduleRiskToolSettingName.RiskOccuranceEachIter.ToString(), true) ? RiskOrOpportunityOccuranceMode.RandomEachIteration : RiskOrOpportunityOccuranceMode.ExactPercentageOverall;
            _prj.AddCustomProperty(ScheduleRiskToolSettingName.BRASATEC_SR_ROOccuranceMode.ToString(), newValue);
            _prj.DeleteCustomProperty(LegacyScheduleRiskToolSettingName.RiskOccuranceEachIter.ToString());
        }

        /// <summary>
        /// Turns the two legacy comma-separated percentage lists into one list of
        /// RiskFactorMultiplier entries, numbered from 1 in list order.
        /// </summary>
        private void ConvertOldRiskRankingMultiplierSettings()
        {
            // convert sra bc durs to percentage -> 50,40,30,20,10 is ( (100-X ) /100)
            string mostLikelyKeyEventBCDuration = _prj.GetCustomProperty(LegacyScheduleRiskToolSettingName.SraBCDurs.ToString(), "50,40,30,20,10");

            // convert sra wc durs to percentage -> 10,20,30,40,50 is ((100+X ) /100)
            string mostLikelyKeyEventWCDuration = _prj.GetCustomProperty(LegacyScheduleRiskToolSettingName.SraWCDurs.ToString(), "10,20,30,40,50");

            // Each piece must parse as an int or int.Parse throws, and the worst-case list needs
            // at least as many entries as the best-case list, since both are indexed by the same
            // i.
            var BCDurs = mostLikelyKeyEventBCDuration.Split(',').Select(x => int.Parse(x)).ToList();
            var WCDurs = mostLikelyKeyEventWCDuration.Split(',').Select(x => int.Parse(x)).ToList();
            var res = new List<RiskFactorMultiplier>();
            // With the fallback lists, the entries come out as 0.5/1.1 through 0.9/1.5, matching
            // DefaultRiskFactors.
            for(int i = 0; i < BCDurs.Count; i++)
            {
                int bc = BCDurs[i];
                int wc = WCDurs[i];
                // The best case shrinks the duration: bc 40 gives (100 - 40) / 100.0 = 0.6, and
                // dividing by 100.0 avoids integer division truncating to 0.
                double bcPerc = (100 - bc) / 100.0;
                // The worst case grows the duration: wc 20 gives (100 + 20) / 100.0 = 1.2.
                double wcPerc = (100 + wc) / 100.0;
                res.Add(new RiskFactorMultiplier()
                {
                    RiskFactorID = (i+1).ToString(),
                    BestCaseMultiplier = bcPerc.ToString(),
                    WorstCaseMultiplier = wcPerc.ToString()
                });
            }
            // Stores the whole list under the new multiplier key, then deletes both legacy list
            // keys.
            _prj.AddCustomProperty(ScheduleRiskToolSettingName.BRASATEC_SR_RiskFactorMultipliers.ToString(), res);
            _prj.DeleteCustomProperty(LegacyScheduleRiskToolSettingName.SraBCDurs.ToString());
            _prj.DeleteCustomProperty(LegacyScheduleRiskToolSettingName.SraWCDurs.ToString());

        }

        /// <summary>
        /// Generic over the value type so that the fallback decides how the legacy property is
        /// read. The map indexer throws KeyNotFoundException for a legacy key without a mapping.
        /// </summary>
        private void ConvertOldSetting<T>(Dictionary<LegacyScheduleRiskToolSettingName, ScheduleRiskToolSettingName> oldSettingToNewSettingMap, LegacyScheduleRiskToolSettingName oldSetting, T defaultSetting)
        {
            var val = _prj.GetCustomProperty<T>(oldSetting.ToString(), defaultSetting);
            _prj.AddCustomProperty(oldSettingToNewSettingMap[oldSetting].ToString(), val);
            _prj.DeleteCustomProperty(oldSetting.ToString());
        }



        /// <summary>
        /// Releases the project reference so this object no longer holds the project.
        /// </summary>
        public void Dispose()
        {
            _prj = null;
        }

        /// <summary>
        /// Builds a new list on each call, so a caller can change the result without affecting
        /// later defaults; GetSettings uses it to replace the matched list.
        /// </summary>
        public static List<RiskFactorMultiplier> DefaultRiskFactors()
        {
            var defaultRiskFactors = new List<RiskFactorMultiplier>()
            {
                new RiskFactorMultiplier { RiskFactorID = "1", BestCaseMultiplier = "0.5", WorstCaseMultiplier = "1.1" },
                new RiskFactorMultiplier { RiskFactorID = "2", BestCaseMultiplier = "0.6", WorstCaseMultiplier = "1.2" },
                new RiskFactorMultiplier { RiskFactorID = "3", BestCaseMultiplier = "0.7", WorstCaseMultiplier = "1.3" },
                new RiskFactorMultiplier { RiskFactorID = "4", BestCaseMultiplier = "0.8", WorstCaseMultiplier = "1.4" },
                new RiskFactorMultiplier { RiskFactorID = "5", BestCaseMultiplier = "0.9", WorstCaseMultiplier = "1.5" }
            };

            return defaultRiskFactors;
        }

        /// <summary>
        /// Maps each distribution mode to its own name, building a new dictionary on every call.
        /// </summary>
        public static Dictionary<DistributionModeType, string> DefaultDistributionModelMap()
        {
            return new Dictionary<DistributionModeType, string>() {
                { DistributionModeType.Triangular, DistributionModeType.Triangular.ToString() },
                { DistributionModeType.BetaPERT, DistributionModeType.BetaPERT.ToString() },
                { DistributionModeType.Normal, DistributionModeType.Normal.ToString() },
                { DistributionModeType.Uniform, DistributionModeType.Uniform.ToString() },
            };
        }
        
    }
}
