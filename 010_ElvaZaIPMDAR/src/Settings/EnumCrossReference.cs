using System;
using System.Collections.Generic;
using System.Linq;
using CyraVik.Common.TextServices;

namespace ElvaZa.IPMDAR.Settings
{
    /// <inheritdoc />
    /// <summary>
    /// EnumCrossReferenceAttribute indicates that the associated property represents one or more cross references to a specified enum that allows mapping project custom field info back to IPMDAR code elements
    /// </summary>
    /// <seealso cref="T:System.Attribute" />
    [AttributeUsage(AttributeTargets.Property)]
    public class EnumCrossReferenceAttribute : Attribute
    {
        /// <summary>
        /// Gets the enum number.
        /// </summary>
        /// <value>
        /// The enum number.
        /// </value>
        public int EnumNum { get; }
        /// <summary>
        /// Initializes a new instance of the <see cref="EnumCrossReferenceAttribute"/> class.
        /// </summary>
        /// <param name="enumNum">The enum number.</param>
        public EnumCrossReferenceAttribute(int enumNum)
        {
            // EnumNum is a plain integer position. It is not checked against any enum, so it must
            // be kept in step with the enum values by hand.
            EnumNum = enumNum;
        }
    }

    /// <summary>
    /// Class IPMDAR_CrossReferencesBase.
    /// Implements the <see cref="Prism.Mvvm.BindableBase" />
    /// </summary>
    /// <typeparam name="T"></typeparam>
    /// <seealso cref="Prism.Mvvm.BindableBase" />
    public abstract class IPMDAR_CrossReferencesBase<T> : Prism.Mvvm.BindableBase
    {
        /// <summary>
        /// Gets the possibilities dictionary for enum types. (the key values are the cross reference strings)
        /// </summary>
        /// <returns>Dictionary&lt;System.String, T&gt;.</returns>
        protected abstract Dictionary<string, T> GetPossibilitiesDictionary();

        /// <summary>
        /// Searches the possibilities dictionary for enum types. (the key values are the cross reference strings) for a match to the provided val parameter string.
        /// </summary>
        /// <param name="val">The string to find a match for.</param>
        /// <param name="evaluationCondition">Defines how the provided val must match cross references.</param>
        /// <returns>A match to the val shows when the val is found to be an Equals, StartsWith, EndsWith or Contains match to a dictionary string key value.</returns>
        public T Search(string val,
            PositiveStringEvaluationCondition? evaluationCondition = PositiveStringEvaluationCondition.Equals)
        {
            // An empty, null or whitespace-only input never matches and returns default(T). For
            // the nullable enum types used here, that is null.
            if (string.IsNullOrWhiteSpace(val))
                return default(T);

            // The dictionary is rebuilt from the current collections on every call, so edits to
            // the lists take effect on the next search. Building it throws if one string appears
            // in two lists.
            var dict = GetPossibilitiesDictionary();
            // A null condition also takes this branch, but the null check inside the loop skips
            // every key, so the call returns default(T).
            if (evaluationCondition != PositiveStringEvaluationCondition.Equals)
            {
                foreach (var kvp in dict)
                    if (evaluationCondition != null)
                        switch (evaluationCondition.GetValueOrDefault())
                        {
                            // The input must contain the configured key, not the other way round.
                            // For example, "Labor Hours" matches the key "Labor".
                            case PositiveStringEvaluationCondition.Contains:
                                // The first key that matches in the dictionary's enumeration order
                                // wins. If one input matches keys in two lists, which list's value
                                // comes back depends on that order.
                                if (val.Contains(kvp.Key))
                                    return kvp.Value;
                                break;
                            case PositiveStringEvaluationCondition.StartsWith:
                                // The key must be a prefix of the input. The comparison uses the
                                // current culture and is case-sensitive.
                                if (val.StartsWith(kvp.Key))
                                    return kvp.Value;
                                break;
                            case PositiveStringEvaluationCondition.EndsWith:
                                // The key must be a suffix of the input, using the same
                                // culture-sensitive, case-sensitive comparison.
                                if (val.EndsWith(kvp.Key))
                                    return kvp.Value;
                                break;
                        }
            }
            else
            {
                // An Equals search is an exact, case-sensitive key lookup, with no trimming of the
                // input.
                if (dict.TryGetValue(val, out var tv))
                    return tv;
            }

            return default(T);
        }

        /// <summary>
        ///     Resets all of the string values that are cross referenced to their default state. (This feature needs to
        ///     keep up with the possible changes to IPMDAR standards, port changes to both columns and the cross reference
        ///     values that are used to identify them.)
        /// </summary>
        public void ResetToDefault()
        {
            // Reflection clears every public property of type ObservableCollection<string>. Any
            // such property added to a subclass is therefore reset as well. The collections are
            // cleared in place, not replaced, so existing bindings keep their instances. Null
            // collections are skipped.
            GetType().GetProperties().Where(p => p.PropertyType == typeof(System.Collections.ObjectModel.ObservableCollection<string>)).Select(p => p.GetValue(this) as System.Collections.ObjectModel.ObservableCollection<string>).ToList().ForEach(c => c?.Clear());
        }

    }
}
