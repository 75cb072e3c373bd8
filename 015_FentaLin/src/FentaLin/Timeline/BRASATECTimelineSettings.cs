/*
 * Loads the default timeline settings from the registry, falling back to defaults built in code.
 * The constructor first builds the key path, then fills the row, margin, gridline and
 * special-effects settings in that order. Each loader passes a default to RegistryHelper and
 * assigns the result through a notifying property. Complex values are stored as JSON strings and
 * deserialized into concrete types, while the two effect flags are read as bools. Only rows 1 and
 * 2 are loaded; rows 3 to 5 and the start and finish dates keep their type defaults.
 */
using System;
using Newtonsoft.Json;
using Prism.Mvvm;
using CyraVik.Common;
using CyraVik.Common.Registry;

namespace FentaLin.Timeline
{
    public class BRASATECTimelineSettings : BindableBase, ISSITimelineSettings
    {
        /// <summary>
        /// Registry key that every loader reads from; it is set in the constructor before any
        /// loader runs.
        /// </summary>
        private string _regPath;
        private DateTime _timelineStart;
        public DateTime TimelineStart 
        { 
            get => _timelineStart; 
            set => SetProperty(ref _timelineStart, value); }
        private DateTime _timelineFinish;
        public DateTime TimelineFinish 
        { 
            get => _timelineFinish; 
            set => SetProperty(ref _timelineFinish, value); 
        }
        private ISSITimelineRowSettings _row1Settings;
        public ISSITimelineRowSettings Row1Settings 
        { 
            get => _row1Settings; 
            set => SetProperty(ref _row1Settings, value); 
        }
        private ISSITimelineRowSettings _row2Settings;
        public ISSITimelineRowSettings Row2Settings 
        { 
            get => _row2Settings; 
            set => SetProperty(ref _row2Settings, value); 
        }
        private ISSITimelineRowSettings _row3Settings;
        public ISSITimelineRowSettings Row3Settings 
        { 
            get => _row3Settings; 
            set => SetProperty(ref _row3Settings, value); 
        }
        private ISSITimelineRowSettings _row4Settings;
        public ISSITimelineRowSettings Row4Settings 
        { 
            get => _row4Settings; 
            set => SetProperty(ref _row4Settings, value); 
        }
        private ISSITimelineRowSettings _row5Settings;
        public ISSITimelineRowSettings Row5Settings 
        { 
            get => _row5Settings;
            set => SetProperty(ref _row5Settings, value); 
        }
        private TimelineMargin _margin;
        public TimelineMargin Margin 
        { 
            get => _margin;
            set => SetProperty(ref _margin, value);
        }
        private ISSITimelineGridSettings _gridlineSettings;
        public ISSITimelineGridSettings GridlineSettings 
        { 
            get => _gridlineSettings; 
            set => SetProperty(ref _gridlineSettings, value); 
        }
        private bool _add3DBevel;
        public bool Add3DBevel 
        { 
            get => _add3DBevel; 
            set => SetProperty(ref _add3DBevel, value); 
        }
        private bool _addShadow;
        public bool AddShadow 
        { 
            get => _addShadow; 
            set => SetProperty(ref _addShadow, value); 
        }

        /// <summary>
        /// Constructor for the settings class.  
        /// </summary>
        public BRASATECTimelineSettings(IAldeTix brasatecApp)
        {
            // This must run before the loaders below, because they all read _regPath; the key sits
            // under the application's base path at \Default Settings\Default Timeline Settings.
            _regPath = brasatecApp.BaseRegistryPath + @"\Default Settings\" +  @"Default Timeline Settings";

            GetTimelineRowSettings();
            GetMarginSettings();
            GetGridlineSettings();
            GetSpecialEffectsSettings();          
        }

        private void GetMarginSettings()
        {
            // Margin Settings
            //  - Above Row 
            //  - Left Margin
            //  - Right Margin
            TimelineMargin defaultMargin = new TimelineMargin(1f, 1f, .5f);

            // The default is serialized so it can serve as the fallback value; when the registry
            // has no entry, that same JSON comes back and deserializes to a margin equal to
            // defaultMargin.
            string strMargin = RegistryHelper.GetRegistryKeyValue(_regPath, BRASATECTimelineRegistrySetting.Margin.ToString(),
                JsonConvert.SerializeObject(defaultMargin));
            // A stored value that is not valid JSON makes JsonConvert throw, and the exception
            // leaves the constructor; a stored "null" leaves Margin null.
            Margin = JsonConvert.DeserializeObject<TimelineMargin>(strMargin);
        }

        /// <summary>
        /// One default object serves both rows, and each fallback JSON is taken before the next
        /// changes, so row 1's default is captured first. IncrementHeight is 0.25 × 72 = 18.
        /// </summary>
        private void GetTimelineRowSettings()
        {
            // Get the Row 1 settings from the registry
            BRASATECTimelineRowSettings defaultSettings = new BRASATECTimelineRowSettings
            {
                IncludeRow = true,
                IncrementType = TimelineIncrementType.CalendarYear,
                IncrementFormat = TimelineIncrementFormat.yyyy,
                IncrementHeight = 0.25f * (float)72.0,
                IncrementShapeStyle = new ShapeStyles.ShapeStyles(),
            };

            // Get the value from the registry or create a new settings using all the default values above (specified in code).
            string str = RegistryHelper.GetRegistryKeyValue<string>(_regPath,
                BRASATECTimelineRegistrySetting.Row1Settings.ToString(),
                JsonConvert.SerializeObject(defaultSettings));
            // Deserializing yields a new object, so Row1Settings is never the defaultSettings
            // instance changed below.
            Row1Settings = JsonConvert.DeserializeObject<BRASATECTimelineRowSettings>(str);

            // Get the Row 2 settings from the registry
            defaultSettings.IncludeRow = true;
            // IncrementHeight is not reset, so row 2's fallback keeps the 18 set above; only the
            // type, format and shape style change.
            defaultSettings.IncrementType = TimelineIncrementType.Month;
            defaultSettings.IncrementFormat = TimelineIncrementFormat.MM_Num;
            defaultSettings.IncrementShapeStyle = new ShapeStyles.ShapeStyles();

            str = RegistryHelper.GetRegistryKeyValue<string>(_regPath,
                BRASATECTimelineRegistrySetting.Row2Settings.ToString(),
                JsonConvert.SerializeObject(defaultSettings));
            Row2Settings = JsonConvert.DeserializeObject<BRASATECTimelineRowSettings>(str);
        }

        /// <summary>
        /// The default grid height is 7 × 72 = 504, and a GridlineColorRGB of 0 has all color
        /// channels at zero, which is black.
        /// </summary>
        private void GetGridlineSettings()
        {
            // Get the Gridline settings from the registry
            ISSITimelineGridSettings defaultSettings = new BRASATECTimelineGridSettings
            {
                HasGrid = true,
                GridHeight = 7.0f * (float)72.0,
                Frequency = GridlineFrequency.EveryMonth,
                GridlineColorRGB = 0,
            };

            // Get the value from the registry or create a new settings using all the default values above (specified in code).
            string str = RegistryHelper.GetRegistryKeyValue<string>(_regPath,
                BRASATECTimelineRegistrySetting.GridlineSettings.ToString(),
                JsonConvert.SerializeObject(defaultSettings));
            // The default is typed as the interface, but the JSON is deserialized as the concrete
            // class because Json.NET cannot create an instance of an interface.
            GridlineSettings = JsonConvert.DeserializeObject<BRASATECTimelineGridSettings>(str);
        }

        private void GetSpecialEffectsSettings()
        {
            // Get the settings for:
            // a - Add 3D Bevel
            // b - Add Shadow
            Add3DBevel = RegistryHelper.GetRegistryKeyValue<bool>(_regPath, BRASATECTimelineRegistrySetting.Add3DBevel.ToString(), false);
            // Both flags fall back to false when the registry has no value, and unlike the other
            // settings they are read as bools rather than JSON.
            AddShadow = RegistryHelper.GetRegistryKeyValue<bool>(_regPath, BRASATECTimelineRegistrySetting.AddShadow.ToString(), false);
        }

        /// <summary>
        /// This always returns null, so callers get no saved settings from it.
        /// </summary>
        public static BRASATECTimelineSettings GetSavedTimelineSettings()
        {
            return null;
        }

        /// <summary>
        /// Member names become registry value names through ToString(), so renaming a member
        /// changes which stored value is read.
        /// </summary>
        private enum BRASATECTimelineRegistrySetting
        {
            Row1Settings,
            Row2Settings,
            Margin,
            GridlineSettings,
            Add3DBevel,
            AddShadow,
        }
    }
}
