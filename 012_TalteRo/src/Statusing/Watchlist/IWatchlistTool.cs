/*
 * Disposable watchlist tool that holds its settings and one watchlist collection per project;
 * AddProjectWatchlistCollection returns a collection for the given project.
 */
using Microsoft.Win32;
using CyraVik.Common.Settings;
using CyraVik.Common.TextServices;
using System.Windows;
using IO = System.IO;
using MSProject = Microsoft.Office.Interop.MSProject;

namespace TalteRo.Statusing.Watchlist
{
    public interface IWatchlistTool : System.IDisposable
    {
        WatchlistSettings Settings { get; set; }

        System.Collections.ObjectModel.ObservableCollection<ProjectWatchlistCollection> ProjectWatchlists { get; set; }

        ProjectWatchlistCollection AddProjectWatchlistCollection(MSProject.Project prj);
    }
}
