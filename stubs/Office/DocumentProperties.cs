// Stands in for the Office DocumentProperties / DocumentProperty collection (Microsoft.Office.Core) with an in-memory store.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Microsoft.Office.Core
{
    /// <summary>
    /// Properties live in a list and are found by 1-based position or by name, ignoring case.
    /// </summary>
    public interface DocumentProperty
    {
        string Name { get; set; }
        object Value { get; set; }
        MsoDocProperties Type { get; set; }
        void Delete();
    }

    public interface DocumentProperties : IEnumerable
    {
        int Count { get; }
        /// <summary>By 1-based position or by name; a missing name throws, as in Office.</summary>
        DocumentProperty this[object Index] { get; }
        DocumentProperty Add(string Name, bool LinkToContent, object Type = null, object Value = null, object LinkSource = null);
    }

    /// <summary>In-memory document properties a host stand-in keeps with its document.</summary>
    public class DocumentPropertyCollection : DocumentProperties
    {
        readonly List<Property> items = new List<Property>();

        public class Property : DocumentProperty
        {
            public DocumentPropertyCollection Owner;
            public string Name { get; set; }
            public object Value { get; set; }
            public MsoDocProperties Type { get; set; }
            public void Delete() => Owner.items.Remove(this);
        }

        public int Count => items.Count;

        public DocumentProperty this[object Index] =>
            Index is string name ? items.Find(p => string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase)) ?? throw new ArgumentException("No document property named " + name)
                                 : items[Convert.ToInt32(Index) - 1];

        public DocumentProperty Add(string Name, bool LinkToContent, object Type = null, object Value = null, object LinkSource = null)
        {
            if (items.Exists(p => string.Equals(p.Name, Name, StringComparison.OrdinalIgnoreCase))) throw new ArgumentException("Document property exists: " + Name);
            // LinkToContent and LinkSource are ignored here, unlike Office, which links such a
            // property to its source.
            var p = new Property { Owner = this, Name = Name, Value = Value, Type = Type is MsoDocProperties t ? t : MsoDocProperties.msoPropertyTypeString };
            items.Add(p);
            return p;
        }

        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }
}
