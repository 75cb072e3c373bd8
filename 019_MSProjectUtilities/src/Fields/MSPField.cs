namespace MSProjectUtilities.Fields
{
    using System;
    using Microsoft.Office.Interop.MSProject;
    using Exception = System.Exception;
    using Newtonsoft.Json;
    using Prism.Mvvm;

    /// <summary>
    /// MS Project field model
    /// </summary>
    public abstract class MSPField : BindableBase, IMSPField
    {
        private string _name;

        /// <summary>
        /// Gets the name of the field.
        /// </summary>
        [JsonIgnoreAttribute]
        public string Name
        {
            get => _name;
            protected set => SetProperty(ref _name, value);
        }

        private string _displayName;

        /// <summary>
        /// Gets the name to display.
        /// </summary>
        [JsonIgnoreAttribute]
        public string DisplayName
        {
            get => _displayName;
            set => SetProperty(ref _displayName, value);
        }

        private string _fullName;

        /// <summary>
        /// Gets the full name of the field.
        /// </summary>
        [JsonIgnoreAttribute]
        public string FullName
        {
            get => _fullName;
            set => SetProperty(ref _fullName, value);
        }

        /// <summary>
        /// Gets the field constant.
        /// </summary>
        public PjField FieldConstant { get; protected set; }

        /// <summary>
        /// Gets the entity the field corresponds to.
        /// </summary>
        [JsonIgnoreAttribute]
        public MSPEntityType EntityType { get; protected set; }

        /// <summary>
        /// Gets the data type.
        /// </summary>
        [JsonIgnoreAttribute]
        public MSPFieldDataType DataType { get; protected set; }

        public PrimativeFieldDataType BaseDataType { get; set; }

        /// <summary>
        /// Gets a value indicating whether this field is considered an enterprise field.
        /// </summary>
        /// <returns>true if this field is an enterprise field, false if not.</returns>
        [JsonIgnoreAttribute]
        public bool IsEnterprise { get; protected set; }

        /// <summary>
        /// Gets a value indicating whether this is a null field.
        /// </summary>
        [JsonIgnoreAttribute]
        public bool IsNull { get; protected set; }

        /// <summary>
        /// Builds the "None" placeholder field: FieldConstant keeps its default of 0 and IsNull is
        /// true.
        /// </summary>
        protected MSPField()
        {
            Name = "None";
            DisplayName = "None";
            FullName = "None";
            IsEnterprise = false;
            IsNull = true;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MSPField"/> class.
        /// </summary>
        /// <param name="fieldConstant">The field constant.</param>
        /// <param name="prjApp">The PRJ application.</param>
        public MSPField(PjField fieldConstant, Application prjApp)
        {
            FieldConstant = fieldConstant;
            SetFieldProperties(prjApp);
        }

        /// <summary>
        /// If Project cannot name the constant, the field falls back to the "None" placeholder
        /// state with constant 0.
        /// </summary>
        private void SetFieldProperties(Application prjApp)
        {
            bool fieldIsGood = true;
            try
            {
                Name = prjApp.FixedFieldConstantToFieldName(FieldConstant);
            }
            catch (Exception)
            {
                fieldIsGood = false;
            }

            if (fieldIsGood)
            {
                EntityType = MSPFieldHelper.GetFieldEntity(FieldConstant);
                IsEnterprise = MSPFieldHelper.IsFieldAnEnterpriseField(FieldConstant);
                IsNull = false;

                // DataType and BaseDataType are only filled in for local fields; enterprise fields
                // keep their defaults here.
                if (!IsEnterprise)
                {
                    DataType = MSPFieldHelper.GetMSPLocalFieldDataType(FieldConstant);
                    BaseDataType = MSPFieldHelper.GetLocalFieldPrimativeDataType(FieldConstant);
                }
            }
            else
            {
                FieldConstant = 0;
                Name = "None";
                DisplayName = "None";
                FullName = "None";
                IsNull = true;
            }
        }

        /// <summary>
        /// Refreshes this instance.
        /// </summary>
        public virtual void Refresh(Application prjApp)
        {
            try
            {
                prjApp.FixedFieldConstantToFieldName(FieldConstant);
            }
            catch (Exception)
            {
                FieldConstant = 0;
                Name = "None";
                DisplayName = "None";
                FullName = "None";
                IsNull = true;
            }
        }

        /// <summary>
        /// Returns a <see cref="System.String" /> that represents this instance.
        /// </summary>
        /// <returns>A <see cref="System.String" /> that represents this instance.</returns>
        public override string ToString()
        {
            return FullName;
        }

        /// <summary>
        /// A constant of 0 always gives the "None" placeholder; any other constant gives an
        /// enterprise or local field depending on the helper's check.
        /// </summary>
        public static IMSPField FromFieldConstant(PjField fieldConstant, Application prjApp)
        {
            if (fieldConstant == 0)
            {
                return NoneField();
            }

            IMSPField field;
            if (!MSPFieldHelper.IsFieldAnEnterpriseField(fieldConstant))
            {
                field = new MSPLocalField(fieldConstant, prjApp);
            }
            else
            {
                field = new MSPEnterpriseField(fieldConstant, prjApp);
            }

            return field;
        }

        /// <summary>
        /// The name "none", in any case, and any name Project cannot resolve or build both give the
        /// "None" placeholder. A null baseName throws before the try block.
        /// </summary>
        public static IMSPField FromFieldName(string baseName, Application prjApp, PjFieldType fieldType = PjFieldType.pjTask)
        {
            if (baseName.ToLower() != "none")
            {
                try
                {
                    var constant = prjApp.FieldNameToFieldConstant2(baseName, fieldType);
                    IMSPField field;
                    if (!MSPFieldHelper.IsFieldAnEnterpriseField(constant))
                    {
                        field = new MSPLocalField(constant, prjApp);
                    }
                    else
                    {
                        field = new MSPEnterpriseField(constant, prjApp);
                    }

                    return field;
                }
                catch (Exception)
                {
                    return NoneField();
                }
            }
            else
            {
                return NoneField();
            }
        }

        /// <summary>
        /// Each call returns a new placeholder instance, so placeholders cannot be compared by
        /// reference.
        /// </summary>
        public static MSPField NoneField()
        {
            return new MSPLocalField();
        }
    }
}
