/*
 * Owns the watchlist settings and one ProjectWatchlistCollection per project passed to
 * AddProjectWatchlistCollection. A new collection is built with the settings' current default
 * initial date field, added to ProjectWatchlists and returned. A null project returns null and
 * adds nothing. Dispose disposes the settings and then every collection.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Prism.Mvvm;
using Prism.Regions;
using CyraVik.Common;

namespace TalteRo.Statusing.Watchlist
{
    public class WatchlistTool : BindableBase, IWatchlistTool
    {
        #region Props
        private WatchlistSettings _settings;
        public WatchlistSettings Settings
        {
            get { return _settings; }
            set { SetProperty(ref _settings, value); }
        }
        private System.Collections.ObjectModel.ObservableCollection<ProjectWatchlistCollection> _projectWatchlists;
        public System.Collections.ObjectModel.ObservableCollection<ProjectWatchlistCollection> ProjectWatchlists
        {
            get { return _projectWatchlists; }
            set { SetProperty(ref _projectWatchlists, value); }
        }
        #endregion
        #region Ctor

        public WatchlistTool(IAldeTix ssiApp,
                             IMSPHelper mspHelper)
        {
            Initialize(ssiApp, mspHelper);
        }
        #endregion
        #region Initialization

        private void Initialize(IAldeTix ssiApp, IMSPHelper mspHelper)
        {
            Settings = new WatchlistSettings(ssiApp, mspHelper);

            // Assigned to the field, so no PropertyChanged is raised for ProjectWatchlists during
            // construction.
            _projectWatchlists = new System.Collections.ObjectModel.ObservableCollection<ProjectWatchlistCollection>();
        }
        #endregion

        public ProjectWatchlistCollection AddProjectWatchlistCollection(Project prj)
        {
            // There is no check for a project already in the list; adding the same project twice
            // yields two separate collections.
            if(!(prj is null))
            {
                // The default date field is read at this moment, so later changes to the settings
                // do not affect collections already created.
                var retVal = ProjectWatchlistCollection.FromProject(prj, Settings.DefaultInitialDateField);
                ProjectWatchlists.Add(retVal);
                return retVal;
            }
            return null;
        }
        #region IDispose

        public void Dispose()
        {
            Settings.Dispose();
            foreach (var item in ProjectWatchlists)
            {
                item.Dispose();
            }
        }
        #endregion
    }
}
