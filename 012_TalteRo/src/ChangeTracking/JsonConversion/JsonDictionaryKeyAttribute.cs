/*
 * Marks the one property whose value keys an entry in the dictionary converters.
 */
using System;

namespace TalteRo.ChangeTracking.JsonConversion
{
    [AttributeUsage(AttributeTargets.Property)]
    public class JsonDictionaryKeyAttribute : Attribute
    {
    }
}
