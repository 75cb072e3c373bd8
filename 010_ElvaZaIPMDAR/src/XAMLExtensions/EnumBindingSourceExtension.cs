/*
 * Markup extension that supplies an enum type's values as a XAML binding source. EnumType is
 * checked when it is set and must be an enum or a nullable enum. ProvideValue turns it into an
 * array of the enum's values, with a leading null slot in the nullable case.
 */
using System;
using System.Windows.Markup;

namespace ElvaZa.IPMDAR.XAMLExtensions
{
    public class EnumBindingSourceExtension : MarkupExtension
    {
        private Type _enumType;
        public Type EnumType
        {
            get { return this._enumType; }
            set
            {
                if (value != this._enumType)
                {
                    if (null != value)
                    {
                        // GetUnderlyingType returns null for a type that is not nullable, so
                        // typeof(int?) is checked as int and throws, while a nullable enum passes;
                        // setting null or the current value skips the check.
                        Type enumType = Nullable.GetUnderlyingType(value) ?? value;
                        if (!enumType.IsEnum)
                        {
                            throw new ArgumentException("Type must be for an Enum.");
                        }
                    }

                    this._enumType = value;
                }
            }
        }

        public EnumBindingSourceExtension() { }

        public EnumBindingSourceExtension(Type enumType)
        {
            this.EnumType = enumType;
        }

        public override object ProvideValue(IServiceProvider serviceProvider)
        {
            // EnumType must come from the constructor or the property; XAML use without it throws
            // here.
            if (null == this._enumType)
                throw new InvalidOperationException("The EnumType must be specified.");

            Type actualEnumType = Nullable.GetUnderlyingType(this._enumType) ?? this._enumType;
            Array enumValues = Enum.GetValues(actualEnumType);

            if (actualEnumType == this._enumType)
                return enumValues;

            // For a nullable enum the array is one longer and the values are copied from index 1,
            // which leaves index 0 null. With values A and B the result is
            // [null, A, B].
            Array tempArray = Array.CreateInstance(typeof(object), enumValues.Length + 1);
            enumValues.CopyTo(tempArray, 1);
            return tempArray;
        }
    }
}
