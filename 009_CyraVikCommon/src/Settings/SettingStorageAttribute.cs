/*
 * Marks a property with where its setting is stored, plus an optional storage name, default value
 * and value type. Only one is allowed per property, and only DefaultValue can change after
 * construction.
 */
using System;

namespace CyraVik.Common.Settings
{
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = false)]
    public class SettingStorageAttribute: Attribute
    {
        public SettingStorageLocation Location { get; }
        public string Name { get; }
        public object DefaultValue { get; set; }
        public Type ValueType { get; }

        public SettingStorageAttribute(SettingStorageLocation location, string name = null, object defaultValue = null, Type valueType = null)
        {
            Location = location;
            Name = name;
            DefaultValue = defaultValue;
            ValueType = valueType;
        }
    }
}
