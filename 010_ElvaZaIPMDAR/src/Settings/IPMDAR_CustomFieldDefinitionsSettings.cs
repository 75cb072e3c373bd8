using ElvaZa.IPMDAR.Enums;
using System;
using CyraVik.Common.Settings;
using Prism.Mvvm;


namespace ElvaZa.IPMDAR.Settings
{
    /// <summary>
    /// Class IPMDAR_CustomFieldDefinitionsSettings.
    /// Implements the <see cref="BindableBase" />
    /// Implements the <see cref="IResettable" />
    /// </summary>
    /// <seealso cref="BindableBase" />
    /// <seealso cref="IResettable" />
    public class IPMDAR_CustomFieldDefinitionsSettings<T>: BindableBase, IResettable where T : struct, IConvertible
    {
        /// <summary>
        /// The _field01
        /// </summary>
        private IPMDAR_CustomFieldDefinitionSettings<T> _field01;
        /// <summary>
        /// The _field02
        /// </summary>
        private IPMDAR_CustomFieldDefinitionSettings<T> _field02;
        /// <summary>
        /// The _field03
        /// </summary>
        private IPMDAR_CustomFieldDefinitionSettings<T> _field03;
        /// <summary>
        /// The _field04
        /// </summary>
        private IPMDAR_CustomFieldDefinitionSettings<T> _field04;
        /// <summary>
        /// The _field05
        /// </summary>
        private IPMDAR_CustomFieldDefinitionSettings<T> _field05;
        /// <summary>
        /// The _field06
        /// </summary>
        private IPMDAR_CustomFieldDefinitionSettings<T> _field06;
        /// <summary>
        /// The _field07
        /// </summary>
        private IPMDAR_CustomFieldDefinitionSettings<T> _field07;
        /// <summary>
        /// The _field08
        /// </summary>
        private IPMDAR_CustomFieldDefinitionSettings<T> _field08;
        /// <summary>
        /// The _field09
        /// </summary>
        private IPMDAR_CustomFieldDefinitionSettings<T> _field09;
        /// <summary>
        /// The _field10
        /// </summary>
        private IPMDAR_CustomFieldDefinitionSettings<T> _field10;

        /// <summary>
        /// Gets or sets the field01.
        /// </summary>
        /// <value>The field01.</value>
        public IPMDAR_CustomFieldDefinitionSettings<T> Field01
        {
            // The ten fields are fixed slots. Each slot is matched to the custom field identifier
            // of the same number in Initialize.
            get => _field01;
            set => SetProperty(ref _field01, value);
        }
        /// <summary>
        /// Gets or sets the field02.
        /// </summary>
        /// <value>The field02.</value>
        public IPMDAR_CustomFieldDefinitionSettings<T> Field02
        {
            get => _field02;
            set => SetProperty(ref _field02, value);
        }
        /// <summary>
        /// Gets or sets the field03.
        /// </summary>
        /// <value>The field03.</value>
        public IPMDAR_CustomFieldDefinitionSettings<T> Field03
        {
            get => _field03;
            set => SetProperty(ref _field03, value);
        }
        /// <summary>
        /// Gets or sets the field04.
        /// </summary>
        /// <value>The field04.</value>
        public IPMDAR_CustomFieldDefinitionSettings<T> Field04
        {
            get => _field04;
            set => SetProperty(ref _field04, value);
        }
        /// <summary>
        /// Gets or sets the field05.
        /// </summary>
        /// <value>The field05.</value>
        public IPMDAR_CustomFieldDefinitionSettings<T> Field05
        {
            get => _field05;
            set => SetProperty(ref _field05, value);
        }
        /// <summary>
        /// Gets or sets the field06.
        /// </summary>
        /// <value>The field06.</value>
        public IPMDAR_CustomFieldDefinitionSettings<T> Field06
        {
            get => _field06;
            set => SetProperty(ref _field06, value);
        }
        /// <summary>
        /// Gets or sets the field07.
        /// </summary>
        /// <value>The field07.</value>
        public IPMDAR_CustomFieldDefinitionSettings<T> Field07
        {
            get => _field07;
            set => SetProperty(ref _field07, value);
        }
        /// <summary>
        /// Gets or sets the field08.
        /// </summary>
        /// <value>The field08.</value>
        public IPMDAR_CustomFieldDefinitionSettings<T> Field08
        {
            get => _field08;
            set => SetProperty(ref _field08, value);
        }
        /// <summary>
        /// Gets or sets the field09.
        /// </summary>
        /// <value>The field09.</value>
        public IPMDAR_CustomFieldDefinitionSettings<T> Field09
        {
            get => _field09;
            set => SetProperty(ref _field09, value);
        }
        /// <summary>
        /// Gets or sets the field10.
        /// </summary>
        /// <value>The field10.</value>
        public IPMDAR_CustomFieldDefinitionSettings<T> Field10
        {
            get => _field10;
            set => SetProperty(ref _field10, value);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="IPMDAR_CustomFieldDefinitionsSettings{T}"/> class.
        /// </summary>
        public IPMDAR_CustomFieldDefinitionsSettings()
        {
            // All ten slots are filled at construction, so ResetToDefault can call Reset on each
            // one without a null check.
            Initialize();
        }

        /// <summary>
        /// Initializes this instance.
        /// </summary>
        protected void Initialize()
        {
            // Each slot is created with its own identifier. For example, Field03 always starts
            // with FIELD_03. Swapping two identifiers here would swap which custom field each slot
            // describes.
            Field01 = new IPMDAR_CustomFieldDefinitionSettings<T>(IPMDARCustomFieldID.FIELD_01);
            Field02 = new IPMDAR_CustomFieldDefinitionSettings<T>(IPMDARCustomFieldID.FIELD_02);
            Field03 = new IPMDAR_CustomFieldDefinitionSettings<T>(IPMDARCustomFieldID.FIELD_03);
            Field04 = new IPMDAR_CustomFieldDefinitionSettings<T>(IPMDARCustomFieldID.FIELD_04);
            Field05 = new IPMDAR_CustomFieldDefinitionSettings<T>(IPMDARCustomFieldID.FIELD_05);
            Field06 = new IPMDAR_CustomFieldDefinitionSettings<T>(IPMDARCustomFieldID.FIELD_06);
            Field07 = new IPMDAR_CustomFieldDefinitionSettings<T>(IPMDARCustomFieldID.FIELD_07);
            Field08 = new IPMDAR_CustomFieldDefinitionSettings<T>(IPMDARCustomFieldID.FIELD_08);
            Field09 = new IPMDAR_CustomFieldDefinitionSettings<T>(IPMDARCustomFieldID.FIELD_09);
            Field10 = new IPMDAR_CustomFieldDefinitionSettings<T>(IPMDARCustomFieldID.FIELD_10);
        }

        /// <summary>
        /// Resets to default settings.
        /// </summary>
        public void ResetToDefault()
        {
            // ResetToDefault clears each slot's constant and comments in place. The slot instances
            // and their identifiers are kept. If any slot has been set to null, the call throws
            // NullReferenceException.
            Field01.Reset();
            Field02.Reset();
            Field03.Reset();
            Field04.Reset();
            Field05.Reset();
            Field06.Reset();
            Field07.Reset();
            Field08.Reset();
            Field09.Reset();
            Field10.Reset();
        }

        /// <summary>
        /// Occurs after application settings for single user are reset.
        /// </summary>
        public event EventHandler AfterReset;
    }
}
