using ElvaZa.IPMDAR.Enums;
using System;
using Prism.Mvvm;


namespace ElvaZa.IPMDAR.Settings
{
    /// <summary>
    /// Class IPMDAR_CustomFieldDefinitionSettings.
    /// Implements the <see cref="IPMDAR_CustomFieldDefinitionBase" />
    /// </summary>
    /// <seealso cref="IPMDAR_CustomFieldDefinitionBase" />
    public class IPMDAR_CustomFieldDefinitionSettings<T> : IPMDAR_CustomFieldDefinitionBase where T : struct, IConvertible
    {
        /// <summary>
        /// The constant
        /// </summary>
        private T? _fieldConstant;

        /// <summary>
        /// Gets or sets the constant.
        /// </summary>
        /// <value>The constant.</value>
        public T? FieldConstant
        {
            // A null constant means no constant is set for this custom field.
            get => _fieldConstant;
            set => SetProperty(ref _fieldConstant, value);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="IPMDAR_CustomFieldDefinitionSettings{T}"/> class.
        /// </summary>
        public IPMDAR_CustomFieldDefinitionSettings()
        {
            // A parameterless instance gets no field identifier. It only has its constant and
            // comments cleared.
            Reset();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="IPMDAR_CustomFieldDefinitionSettings{T}"/> class.
        /// </summary>
        /// <param name="fieldID">The field identifier.</param>
        public IPMDAR_CustomFieldDefinitionSettings(IPMDARCustomFieldID fieldID)
        {
            // The identifier is set before Reset. Reset changes only the constant and the
            // comments, so the identifier survives later resets.
            CustomFieldID = fieldID;
            Reset();
        }

        /// <summary>
        /// Resets this instance.
        /// </summary>
        public void Reset()
        {
            // Comments become an empty string rather than null.
            FieldConstant = null;
            Comments = string.Empty;
        }
    }
}
