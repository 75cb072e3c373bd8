/*
 * Watchlist task pane settings: the default calculation status, the starting date field and the
 * default watch selection, plus an explicit Save method.
 */
using Microsoft.Office.Interop.MSProject;
using Microsoft.Win32;
using MSProject = Microsoft.Office.Interop.MSProject;
using System.Windows;
using CyraVik.Common.Events;
using MSProjectUtilities;
using CyraVik.Common.TextServices;
using TalteRo.Settings;

namespace TalteRo.Statusing.Watchlist
{
    public interface IWatchlistSettings : ITaskPaneSettings
    {
        ToolCalculationStatus DefaultCalculation { get; set; }

        PjField DefaultInitialDateField { get; set; }

        AddWatchSelection DefaultWatchSelection { get; set; }

        void Save();
    }
}
