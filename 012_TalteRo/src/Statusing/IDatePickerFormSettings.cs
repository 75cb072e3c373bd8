/*
 * Date picker settings: which Project date field it starts from, and whether free-form typed dates
 * are allowed.
 */
using CyraVik.Common.Settings;
using System;

namespace TalteRo.Statusing
{
    public interface IDatePickerFormSettings : IDisposable
    {
        Microsoft.Office.Interop.MSProject.PjField InitialDateField { get; set; }
        bool EnableFreeFormDateEntry { get; set; }
    }
}
