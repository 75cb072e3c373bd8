/*
 * One watchlist of items tied to a parent collection and its project, plus a date field and that
 * field's display name. Changing InitialDateField raises PropertyChanged, which the watchlist
 * handles on itself: it looks up the new display name and resets every item to the new field. The
 * lookup resolves the Project application through Prism's global ContainerLocator, so the
 * container must hold an IMSPApp before any watchlist is created. Refresh passes through to each
 * item. Dispose unhooks the handler, clears the references and disposes the items.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Prism.Ioc;
using Prism.Mvvm;
using CyraVik.Common;
using System;
using System.ComponentModel;

namespace TalteRo.Statusing.Watchlist
{
    public class SingularWatchlist : BindableBase, IDisposable
    {
        #region Props
        public ProjectWatchlistCollection Parent { get; private set; }
        public Project Project { get; private set; }
        private string _name;
        public string Name
        {
            get { return _name; }
            set { SetProperty(ref _name, value); }
        }
        private System.Collections.ObjectModel.ObservableCollection<WatchlistItem> _items = new System.Collections.ObjectModel.ObservableCollection<WatchlistItem>();
        public System.Collections.ObjectModel.ObservableCollection<WatchlistItem> Items
        {
            get { return _items; }
            set { SetProperty(ref _items, value); }
        }
        private PjField _initialDateField;
        public PjField InitialDateField
        {
            get { return _initialDateField; }
            set { SetProperty(ref _initialDateField, value); }
        }
        private string _initialDateFieldDisplayName;
        public string InitialDateFieldDisplayName
        {
            get { return _initialDateFieldDisplayName; }
            set { SetProperty(ref _initialDateFieldDisplayName, value); }
        }
        #endregion

        #region Ctor
        private SingularWatchlist(ProjectWatchlistCollection parent, PjField initialDateField)
        {
            Parent = parent;
            // Copies the parent's project, so the parent must have its Project set before this
            // constructor runs.
            Project = Parent.Project;
            InitialDateField = initialDateField;
            // Called directly because the handler is not attached yet. Items is still empty here,
            // so only the display name is set.
            SetInitialDateFieldDisplayName();
            PropertyChanged += SingularWatchlist_PropertyChanged;
        }

        private void SingularWatchlist_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if(e.PropertyName == nameof(InitialDateField))
            {
                SetInitialDateFieldDisplayName();
            }
        }

        private void SetInitialDateFieldDisplayName()
        {
            // The application comes from the global container rather than the constructor, since
            // Create receives only the parent and the field.
            var app = IContainerProviderExtensions.Resolve<IMSPApp>(Prism.Ioc.ContainerLocator.Container).Application;
            var fld = MSPField.FromFieldConstant(InitialDateField,
                                                 app);
            // The display name is stored separately so bindings can show it without repeating this
            // lookup.
            InitialDateFieldDisplayName = fld.DisplayName;
            foreach (var item in Items)
            {
                // Each existing item is reset to the newly chosen field whenever InitialDateField
                // changes.
                item.Reset(InitialDateField);
            }
        }
        #endregion

        #region Other
        public void Refresh()
        {
            foreach (var item in Items)
            {
                item.Refresh();
            }
        }
        #endregion
        #region IDispose
        public void Dispose()
        {
            // Unhooked first so that clearing state cannot trigger the display-name handler.
            this.PropertyChanged -= SingularWatchlist_PropertyChanged;
            Project = null;
            Parent = null;
            foreach (var item in Items)
            {
                // Items are disposed but left in the collection.
                item.Dispose();
            }
        }
        #endregion
        #region Create
        internal static SingularWatchlist Create(ProjectWatchlistCollection parent, PjField initialDateField)
        {
            return new SingularWatchlist(parent, initialDateField);
        }
        #endregion

    }
}
