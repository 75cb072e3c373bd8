/*
 * Groups three watchlists for one Microsoft Project file, each starting with the same initial date
 * field. Instances are made only through FromProject. Project is assigned before the watchlists
 * are built because each watchlist copies its parent's Project in its own constructor. Dispose
 * clears the project reference and disposes all three watchlists.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Prism.Ioc;
using Prism.Mvvm;
using CyraVik.Common;
using CyraVik.Common.Registry;
using System;

namespace TalteRo.Statusing.Watchlist
{
    public class ProjectWatchlistCollection : BindableBase, IDisposable
    {
        #region Props
        public Project Project { get; private set; }
        private SingularWatchlist _watch1;
        public SingularWatchlist Watch1
        {
            get { return _watch1; }
            set { SetProperty(ref _watch1, value); }
        }
        private SingularWatchlist _watch2;
        public SingularWatchlist Watch2
        {
            get { return _watch2; }
            set { SetProperty(ref _watch2, value); }
        }
        private SingularWatchlist _watch3;
        public SingularWatchlist Watch3 
        {
            get { return _watch3; }
            set { SetProperty(ref _watch3, value); }
        }
        #endregion

        #region Ctor
        private ProjectWatchlistCollection(Project prj, PjField initialDateField)
        {
            // Must come first: SingularWatchlist's constructor reads Parent.Project, so assigning
            // it after the Create calls would leave every watchlist with a null Project.
            Project = prj;
            Watch1 = SingularWatchlist.Create(this, initialDateField);
            Watch2 = SingularWatchlist.Create(this, initialDateField);
            Watch3 = SingularWatchlist.Create(this, initialDateField);
        }
        #endregion

        #region FromProject
        /// <summary>
        /// The only way to build a collection, since the constructor is private.
        /// </summary>
        internal static ProjectWatchlistCollection FromProject(Project prj, PjField initialDateField)
        {
            return new ProjectWatchlistCollection(prj, initialDateField);
        }
        #endregion

        #region IDispose
        public void Dispose()
        {
            Project = null;
            // Watch1 to Watch3 are always set by the constructor, so these calls see non-null
            // values unless a caller has set a property to null.
            Watch1.Dispose();
            Watch2.Dispose();
            Watch3.Dispose();
        }
        #endregion

    }
}
