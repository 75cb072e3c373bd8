/*
 * Backs a Prism dialog for picking files from a list. The opener can pass a delegate under the
 * time-consuming-task key. OnDialogOpened runs that delegate on a background thread while IsBusy
 * is true, refills Files with the result and applies the column name. Every IsSelected change on
 * an item recomputes CanOpen, which gates CloseCommand. Closing returns the names of the items
 * that are both visible and selected.
 */
using Prism.Commands;
using Prism.Events;
using Prism.Mvvm;
using Prism.Regions;
using Prism.Services.Dialogs;
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using CyraVik.WPF.Extended;
using System.Collections.Specialized;
using CyraVik.WPF.Extended.BRASATECListViewNS.Models;

namespace MibeTra.ViewModels {
    public class BRASATECOpenDialogViewModel : BindableBase, IDialogAware { 
        public const string DIALOG_PARAMETER_TIMECONSUMINGTASK = "TimeConsumingTask";
        public const string DIALOG_PARAMETER_FILES = "Files";
        public const string DIALOG_PARAMETER_COLUMNTOSELECT = "ColumnName";

        private string searchQuery;
        private string columnName;
        private ObservableCollection<ISSIListViewItemsSourceModel> files = new ObservableCollection<ISSIListViewItemsSourceModel>();
        private DelegateCommand closeCommand;
        private bool canOpen;
        private bool enableSelectionBox;
        private bool isBusy;

        /// <summary>
        /// The constant passed as the notification name is "ColumnName", which matches this
        /// property, so renaming either one silently breaks bindings.
        /// </summary>
        public string ColumnName { get => columnName; set => SetProperty(ref columnName, value, DIALOG_PARAMETER_COLUMNTOSELECT); }
        public string SearchQuery { get => searchQuery; set => SetProperty(ref searchQuery, value); }
        /// <summary>
        /// Created on first access; CanExecute follows CanOpen, and the constructor links the two.
        /// </summary>
        public DelegateCommand CloseCommand { get => closeCommand ?? (closeCommand = new DelegateCommand(ExecuteCloseCommand, CanExecuteCloseCommand)); }
        public virtual void ExecuteCloseCommand() {
            var dialogResult = new DialogResult(ButtonResult.OK);
            // Only items that are both visible and selected count. For example, with A selected
            // and visible, B selected but hidden, and C unselected, the result holds the string
            // array ["A"].
            dialogResult.Parameters.Add(DIALOG_PARAMETER_FILES, Files.Where(x => x.IsVisible && x.IsSelected).Select(x => x.Name).ToArray());
            if (RequestClose != null)
                RequestClose(dialogResult);
        }
        public virtual bool CanExecuteCloseCommand() => CanOpen;

        #region Dialog related.
        public event Action<IDialogResult> RequestClose;
        public virtual ObservableCollection<ISSIListViewItemsSourceModel> Files {
            get => files;
            set => SetProperty(ref files, value, DIALOG_PARAMETER_FILES);
        }
        public virtual string Title { get; set; }
        public IRegionManager Manager { get; }
        public IEventAggregator EventAggregator { get; }
        public IDialogService Service { get; }

        public BRASATECOpenDialogViewModel(IRegionManager manager, IEventAggregator eventAggregator, IDialogService service) {
            Title = "Browse for PWA files...";
            Manager = manager;
            EventAggregator = eventAggregator;
            Service = service;

            // ObservesProperty raises CanExecuteChanged whenever CanOpen changes, so a bound close
            // button enables and disables with the selection.
            CloseCommand.ObservesProperty(() => CanOpen);
            // Subscribes to each added item's PropertyChanged and unsubscribes removed ones, so
            // selection changes reach item_PropertyChanged.
            Files.CollectionChanged += Files_CollectionChanged;
        }

        private void Files_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e) {
            if (e.OldItems != null) {
                foreach (var item in e.OldItems) ((ISSIListViewItemsSourceModel)item).PropertyChanged -= item_PropertyChanged;
            }
            if (e.NewItems != null) {
                foreach (ISSIListViewItemsSourceModel item in e.NewItems)  item.PropertyChanged += item_PropertyChanged;
            }
        }

        public bool CanOpen { get => canOpen; set => SetProperty(ref canOpen, value); }

        private void item_PropertyChanged(object sender, PropertyChangedEventArgs e) {
            // Only IsSelected triggers a recompute; an IsVisible change on its own leaves CanOpen
            // at its previous value.
            if (e.PropertyName.Equals("IsSelected")) {
                CanOpen = Files.Any(x => x.IsSelected && x.IsVisible);
            }
        }

        public virtual bool CanCloseDialog() => true;
        public virtual void OnDialogClosed() { }
        /// <summary>
        /// Because this is async void, failures of the delegate are caught by the empty catch.
        /// IsBusy is then cleared and Files stays as it was.
        /// </summary>
        public virtual async void OnDialogOpened(IDialogParameters parameters) {
            var colName = string.Empty;
            parameters.TryGetValue(DIALOG_PARAMETER_TIMECONSUMINGTASK, out Func<ISSIListViewItemsSourceModel[]> fs);
            parameters.TryGetValue(DIALOG_PARAMETER_COLUMNTOSELECT, out colName);
            // With no delegate passed, the list is left untouched and only the selection box is
            // enabled.
            if (fs != default(Func<ISSIListViewItemsSourceModel[]>)) {
                IsBusy = true;
                try {
                    var colFiles = await TimeConsumingTaskAsync(fs);
                    // A null result keeps the current Files and ColumnName.
                    if (colFiles != null) {
                        Files.Clear();
                        // Items are added one at a time so each raises CollectionChanged and gets
                        // its PropertyChanged hooked.
                        colFiles.ToList().ForEach(x => Files.Add(x));
                        ColumnName = colName;
                    }
                } catch (Exception) { }
                IsBusy = false;
            }
            // Runs whether or not a delegate was given or it failed.
            EnableSelectionBox = true;
        }

        public bool EnableSelectionBox { get => enableSelectionBox; set => SetProperty(ref enableSelectionBox, value); }
        public bool IsBusy { get => isBusy; set => SetProperty(ref isBusy, value); }
        /// <summary>
        /// Runs the delegate on the thread pool; awaiting it in OnDialogOpened resumes on the UI
        /// context before Files is modified.
        /// </summary>
        public Task<ISSIListViewItemsSourceModel[]> TimeConsumingTaskAsync(Func<ISSIListViewItemsSourceModel[]> action) => Task.Run(() => action());
        #endregion Dialog related.
    }
}
