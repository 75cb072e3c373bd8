using System;
using System.ComponentModel;
using System.Globalization;
using System.Net.Mail;

namespace CyraVik.Common.TextServices
{
    /// <summary>
    /// Shows an enum member by its Description attribute (the member name when it has none).
    /// </summary>
    public class EnumDescriptionTypeConverter : EnumConverter
    {
        public EnumDescriptionTypeConverter(Type type) : base(type) { }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string) && value != null && value.GetType().IsEnum && Enum.IsDefined(value.GetType(), value))
                return ((Enum)value).DescriptionAttr();
            return base.ConvertTo(context, culture, value, destinationType);
        }
    }

    public static class ExtentionMethods
    {
        /// <summary>
        /// The Description attribute text of an enum member, or its name when it has none. It
        /// extends Enum, not T, so the generic MSProjectUtilities.ExtentionMethods.DescriptionAttr
        /// wins where both are imported instead of making the call ambiguous.
        /// </summary>
        public static string DescriptionAttr(this Enum source)
        {
            var field = source.GetType().GetField(source.ToString());
            var attributes = field == null ? null : (DescriptionAttribute[])field.GetCustomAttributes(typeof(DescriptionAttribute), false);
            return attributes != null && attributes.Length > 0 ? attributes[0].Description : source.ToString();
        }

        public static string DescriptionAttr<T>(T source) where T : Enum => DescriptionAttr((Enum)source);

        /// <summary>
        /// Compares a field's text with a value; comparisons ignore case and a null field reads as empty.
        /// </summary>
        public static bool EvaluateCondition(this string fieldValue, StringEvaluationCondition condition, string value)
        {
            string f = fieldValue ?? string.Empty, v = value ?? string.Empty;
            const StringComparison c = StringComparison.OrdinalIgnoreCase;
            switch (condition)
            {
                case StringEvaluationCondition.Equals: return string.Equals(f, v, c);
                case StringEvaluationCondition.DoesNotEqual: return !string.Equals(f, v, c);
                case StringEvaluationCondition.Contains: return f.IndexOf(v, c) >= 0;
                case StringEvaluationCondition.DoesNotContain: return f.IndexOf(v, c) < 0;
                case StringEvaluationCondition.StartsWith: return f.StartsWith(v, c);
                case StringEvaluationCondition.EndsWith: return f.EndsWith(v, c);
                default: return false;
            }
        }
    }

    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum StringEvaluationCondition
    {
        [Description("Equals")] Equals,
        [Description("Does not equal")] DoesNotEqual,
        [Description("Contains")] Contains,
        [Description("Does not contain")] DoesNotContain,
        [Description("Starts with")] StartsWith,
        [Description("Ends with")] EndsWith
    }

    /// <summary>
    /// The conditions a text must meet to match; MUST_HAVE_ANY_VALUE asks only for a value.
    /// </summary>
    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum PositiveStringEvaluationCondition
    {
        [Description("Equals")] Equals,
        [Description("Contains")] Contains,
        [Description("Starts with")] StartsWith,
        [Description("Ends with")] EndsWith,
        [Description("Has any value")] MUST_HAVE_ANY_VALUE
    }

    public static class TextHelper
    {
        /// <summary>
        /// True when the text parses as a date in the current culture.
        /// </summary>
        public static bool IsDate(string text)
        {
            return DateTime.TryParse(text, out _);
        }

        /// <summary>
        /// True for a single address of the form name@domain.tld with no display name.
        /// </summary>
        public static bool IsValidEmail(string email)
        {
            if (string.IsNullOrWhiteSpace(email)) return false;
            try
            {
                var address = new MailAddress(email.Trim());
                return address.Address == email.Trim() && address.Host.Contains(".");
            }
            catch (FormatException)
            {
                return false;
            }
        }
    }
}
