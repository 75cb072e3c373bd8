/*
 * Pairs a full name with a SanitizerProjectItemType value.
 */
using System;

namespace MibeTra.Models
{
    public class SanitizerProjectItem
    {
        public string FullName { get; set; }
        public SanitizerProjectItemType Type { get; set; }
    }
}
