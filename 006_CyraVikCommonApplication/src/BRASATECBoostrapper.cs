/*
 * Bootstraps a Prism/Unity WPF licensing and update UI that runs inside a host process which owns
 * the process lifetime. The bootstrapper resolves a ShellWindow, keeps it in LicensingWindow, and
 * attaches the container's region manager to it whenever the window is rebuilt or ShowWelcomePage
 * changes. Callers prepare WPF with StartupBRASATEC_WPFApplication and LoadResourceDictionaries,
 * then call PerformFirstTimeOpeningOperations, IsAldeTixOkayToUse or the Show…Form methods, which
 * tear down and rebuild the shell before showing it. BRASATECTabControlRegionAdapter turns each
 * view added to a BRASATECTabControl region into a tab and selects the tab that matches the
 * navigated view.
 */
using OfficeOpenXml;
using Prism.Ioc;
using Prism.Modularity;
using Prism.Regions;
using Prism.Services.Dialogs;
using Prism.Unity;
using CyraVik.Common.Extensions;
using CyraVik.Common.Forms;
using CyraVik.Common.Forms.Converters;
using CyraVik.Common.Forms.Modules;
using CyraVik.Common.Forms.Utilities;
using CyraVik.Common.Forms.ViewModels;
using CyraVik.Common.Forms.Views;
using CyraVik.Common.Modules;
using CyraVik.Common.TextServices;
using CyraVik.WPF.Extended;
using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Threading;

namespace CyraVik.Common.Application
{
    using Application = System.Windows.Application;

    public class BRASATECBoostrapper : PrismBootstrapper, System.ComponentModel.INotifyPropertyChanged
    {
        public delegate void ShutDownEventHandler();

        public event PropertyChangedEventHandler PropertyChanged;

        public IAldeTix BRASATECApp { get; set; }

        public event ShutDownEventHandler ShutDown;

        bool _showWelcomePage;
        /// <summary>
        /// Set after the first "days left" prompt, so IsAldeTixOkayToUse shows that prompt at most
        /// once per bootstrapper instance; the hard-stop prompt is not limited by it.
        /// </summary>
        bool _alreadyShowedDaysLeftBeforeNeedToEnterLicenseKeyMessage;

        // Held as a DependencyObject (WindowsBase) so that this class also loads where PresentationFramework is missing (Mono).
        DependencyObject _licensingWindow;

        /// <summary>
        /// Casts the stored DependencyObject back to ShellWindow, so PresentationFramework is only
        /// needed when this property is actually touched.
        /// </summary>
        public ShellWindow LicensingWindow { get { return (ShellWindow)_licensingWindow; } set { _licensingWindow = value; } }


        public bool ShowWelcomePage 
        { 
            get
            {
                return _showWelcomePage;
            }
            set
            {
                _showWelcomePage = value;

                OnPropertyChanged(nameof(ShowWelcomePage));
            }
        }

        /// <summary>
        /// Subscribing here means every later change of ShowWelcomePage reattaches regions through
        /// RefreshRegions until ShutdownBRASATEC_WPFShell detaches the handler.
        /// </summary>
        public BRASATECBoostrapper()
        {
            ExcelPackage.License.SetCommercial("YOUR-EPPLUS-LICENSE-KEY");

            PropertyChanged += BRASATECBoostrapper_PropertyChanged;
        }

        protected void OnPropertyChanged([CallerMemberName] string name = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
        }

        private void BRASATECBoostrapper_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(ShowWelcomePage))
            {
                RefreshRegions();
            }
        }

        /// <summary>
        /// Returns early before CreateShell has run or after shutdown cleared the window. Otherwise
        /// it attaches the container's region manager to the window so regions declared in its XAML
        /// register there, then pushes ShowWelcomePage into the view model when it is a
        /// ShellWindowViewModel.
        /// </summary>
        private void RefreshRegions()
        {
            if (LicensingWindow == null)
                return;

            var RegionMangerLicensingWindow = Container.Resolve<IRegionManager>();
            RegionManager.SetRegionManager(LicensingWindow, RegionMangerLicensingWindow);
            if (LicensingWindow.DataContext is ShellWindowViewModel vmsw)
            {
                vmsw.ShowWelcomePage = ShowWelcomePage;
            }
        }

        /// <summary>
        /// Returns null, so the base bootstrapper receives no shell window of its own; the resolved
        /// window lives only in LicensingWindow and is shown later through ShowCenteredIn.
        /// </summary>
        protected override DependencyObject CreateShell()
        {
            var ShellWindow = Container.Resolve<ShellWindow>();
            LicensingWindow = ShellWindow;

            return null;
        }

        protected override void InitializeShell(DependencyObject shell)
        {
            base.InitializeShell(shell);

            RefreshRegions();
        }

        protected override void ConfigureModuleCatalog(IModuleCatalog moduleCatalog)
        {
            base.ConfigureModuleCatalog(moduleCatalog);
            ConfigureBaseModuleCatalog(moduleCatalog);
        }

        protected void ConfigureBaseModuleCatalog(IModuleCatalog moduleCatalog)
        {
            moduleCatalog.AddModule<BRASATECHelperModule>();
            moduleCatalog.AddModule<BRASATECLicensingModule>();
            moduleCatalog.AddModule<BRASATECUpdatingModule>();
            moduleCatalog.AddModule<BRASATECCommonUIModule>();
        }

        protected override void RegisterTypes(IContainerRegistry containerRegistry)
        {
            // A singleton, so every resolve of IAldeTix in this container yields the same
            // instance.
            containerRegistry.RegisterSingleton<IAldeTix, AldeTix>();

            containerRegistry.RegisterSingleton<IDialogService, BRASATECDialogService>();
        }

        protected override void ConfigureRegionAdapterMappings(RegionAdapterMappings regionAdapterMappings)
        {
            base.ConfigureRegionAdapterMappings(regionAdapterMappings);
            // The adapter is resolved from the container, which supplies its
            // IRegionBehaviorFactory constructor argument.
            regionAdapterMappings.RegisterMapping(typeof(BRASATECTabControl), Container.Resolve<BRASATECTabControlRegionAdapter>());
        }

        /// <summary>
        /// Where PresentationFramework is missing (Mono) the add-in runs without its WPF windows.
        /// </summary>
        public static void RunWhereWPFIsPresent(Action step)
        {
            // Only the two load failures are swallowed; any other exception thrown by step still
            // propagates to the caller.
            try { step(); }
            catch (Exception e) when (e is FileNotFoundException || e is TypeLoadException) { }
        }

        public static void StartupBRASATEC_WPFApplication()
        {
            // Reuses an Application already present in the process and creates one only when
            // Application.Current is null.
            var app = Application.Current;
            if (app == null)
                app = new Application();

            // The host owns the process, so closing the licensing window must not end the WPF
            // application. ShutdownBRASATEC_WPFApplication ends it explicitly.
            app.ShutdownMode = ShutdownMode.OnExplicitShutdown;
        }

        /// <summary>
        /// Clearing LicensingWindow first makes RefreshRegions a no-op until a new shell exists.
        /// The two named regions are removed so the next shell can register regions with the same
        /// names without clashing.
        /// </summary>
        private void ShutdownBRASATEC_WPFShell()
        {
            LicensingWindow = null;

            var regionManager = Container.Resolve<IRegionManager>();
            regionManager.Regions.Remove("Content");
            regionManager.Regions.Remove("BRASATECEnterLicenseKeyOnly");

            this.PropertyChanged -= BRASATECBoostrapper_PropertyChanged;

            ShutDown?.Invoke();
        }

        /// <summary>
        /// CreateShell stores a newly resolved window in LicensingWindow, and InitializeShell then
        /// calls RefreshRegions on it.
        /// </summary>
        private void StartupBRASATEC_WPFShell()
        {
            var shell = this.CreateShell();
            this.InitializeShell(shell);

            //An issue comes up where when you invoke the InitializeShell it resets the ShowWelcomePage to false and then causes issue with refreshing the regions
            this.PropertyChanged -= BRASATECBoostrapper_PropertyChanged;
            // Removing before adding leaves exactly one handler attached, whether or not
            // ShutdownBRASATEC_WPFShell ran before, so ShowWelcomePage changes refresh the regions
            // once.
            this.PropertyChanged += BRASATECBoostrapper_PropertyChanged;
        }

        /// <summary>
        /// Used by both Show…Form methods so each showing starts from a freshly built window with
        /// fresh regions.
        /// </summary>
        private void RestartBRASATEC_WPFShell()
        {
            ShutdownBRASATEC_WPFShell();
            StartupBRASATEC_WPFShell();
        }

        /// <summary>
        /// Shuts down the WPF application and then the dispatcher of the calling thread, so it is
        /// expected to run on the UI thread.
        /// </summary>
        public virtual void ShutdownBRASATEC_WPFApplication()
        {
            if (Application.Current != null)
                Application.Current.Shutdown();

            Dispatcher.CurrentDispatcher.InvokeShutdown();
        }

        public static void LoadResourceDictionary(string assemblyDllNameWithoutExtension, string resourceDictionaryRelativePath)
        {
            var BRASATECCommonApplicationPath = new FileInfo(new Uri(System.Reflection.Assembly.GetExecutingAssembly().CodeBase).AbsolutePath).DirectoryName;

            var rdLicensing = new ResourceDictionary();
            var rdLicensingUri = new Uri("pack://application:,,,/" + assemblyDllNameWithoutExtension + ";component/" + resourceDictionaryRelativePath, UriKind.Absolute);
            rdLicensing.Source = rdLicensingUri;

            if (!Application.Current.Resources.MergedDictionaries.Contains(rdLicensing))
                Application.Current.Resources.MergedDictionaries.Add(rdLicensing);
        }
        public static void LoadResourceDictionaries()
        {
            LoadResourceDictionary("CyraVik.Common.Forms", @"Themes/Generic.xaml");
            LoadResourceDictionary("CyraVik.OfficeTheme", "OfficeTheme.xaml");
            LoadResourceDictionary("BRASATECPlaceHolderTextBox", "BRASATECPlaceHolderTextBox.OfficeThemes.xaml");

            var assemblyPath = new FileInfo(new Uri(System.Reflection.Assembly.GetExecutingAssembly().CodeBase).AbsolutePath).DirectoryName;
            var rdConverters = new ResourceDictionary();
            rdConverters.Add("boolToWindowStyle", new WindowStyleConverter());
            // The Poppins font is loaded from a Fonts folder beside the executing assembly's file,
            // which is why the assembly directory is derived from CodeBase.
            rdConverters.Add("PoppinsFont", new FontFamily(new Uri("file:///" + assemblyPath + "/Fonts/"), "./#Poppins"));

            if (!Application.Current.Resources.MergedDictionaries.Contains(rdConverters))
                Application.Current.Resources.MergedDictionaries.Add(rdConverters);
        }

        /// <summary>
        /// The window is rebuilt before the flag is set, so the flag's change reaches the new
        /// window's view model through RefreshRegions.
        /// </summary>
        public void ShowEnterLicenseKeyForm(IntPtr WindowHandle, bool Modal)
        {
            RestartBRASATEC_WPFShell();

            //When openeing via Help menu we don't need to indicate to show the Welcome page
            ShowWelcomePage = false;

            LicensingWindow.ShowCenteredIn(WindowHandle, Modal);
        }

        public void ShowWelcomeForm(IntPtr WindowHandle, bool Modal)
        {
            // On first opening the shell built during the bootstrapper run is used as is;
            // PerformFirstTimeOpeningOperations clears _firstTimeOpening only after
            // CheckforLicenseKey, so the welcome form it opens also skips the rebuild.
            if(!_firstTimeOpening)
                RestartBRASATEC_WPFShell();

            ShowWelcomePage = true;

            LicensingWindow.ShowCenteredIn(WindowHandle, Modal);
        }

        /// <summary>
        /// IsSSIAppOkayToUse returns a usable flag and a message. If usable and the message is
        /// non-blank, a Yes/No prompt is shown once; if not usable, the prompt is shown on every
        /// call. Choosing Yes opens the license form modally in either case.
        /// </summary>
        public virtual bool IsAldeTixOkayToUse(IntPtr windowHandle)
        {
            var isOkayToUse = BRASATECApp.IsSSIAppOkayToUse();

            var isAppOkayToUse = isOkayToUse.Item1;
            var message = isOkayToUse.Item2;

            if (isAppOkayToUse)
            {
                if (!string.IsNullOrWhiteSpace(message))
                {
                    if (!_alreadyShowedDaysLeftBeforeNeedToEnterLicenseKeyMessage)
                    {
                        var dlgResult = System.Windows.Forms.MessageBox.Show(message, BRASATECApp.Name.DescriptionAttr(), System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation);
                        _alreadyShowedDaysLeftBeforeNeedToEnterLicenseKeyMessage = true;

                        if (dlgResult == System.Windows.Forms.DialogResult.Yes)
                            ShowEnterLicenseKeyForm(windowHandle, true);
                    }
                }
            }
            else
            { 
                var dlgResult = System.Windows.Forms.MessageBox.Show(message, BRASATECApp.Name.DescriptionAttr(), System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation);

                if (dlgResult == System.Windows.Forms.DialogResult.Yes)
                    ShowEnterLicenseKeyForm(windowHandle, true);

                // In this branch isAppOkayToUse is already false, so the method returns false
                // whether or not a key was entered in the form.
                if (string.IsNullOrWhiteSpace(this.BRASATECApp.UserInfo.LicenseKey))
                    isAppOkayToUse = false;
            }

            return isAppOkayToUse;
        }

        bool _firstTimeOpening = true;
        /// <summary>
        /// Runs its body only once per bootstrapper instance because _firstTimeOpening is cleared
        /// at the end. An update check also requires CanUserCheckForUpdates().Item1,
        /// NeedToCheckForUpdates, and no earlier check in this session.
        /// </summary>
        public void PerformFirstTimeOpeningOperations(IntPtr windowHandle)
        {
            if (!_firstTimeOpening)
                return;

            CheckforLicenseKey(windowHandle);

            if (BRASATECApp.CanUserCheckForUpdates().Item1)
            {
                if (BRASATECApp.NeedToCheckForUpdates && !BRASATECApp.AlreadyCheckedForUpdatesThisSession)
                {
                    CheckForUpdates(windowHandle);
                }
            }

            _firstTimeOpening = false;
        }

        /// <summary>
        /// The welcome form opens only when both the license key and the trial key are blank, the
        /// installation level is User, and no request was made earlier this session.
        /// </summary>
        void CheckforLicenseKey(IntPtr windowHandle)
        {
            if (String.IsNullOrWhiteSpace(BRASATECApp.UserInfo.LicenseKey) && String.IsNullOrWhiteSpace(BRASATECApp.UserInfo.TrialLicenseKey) && BRASATECApp.InstallationLevel == InstallationType.User && !BRASATECApp.AlreadyAskedForLicenseKeyThisSession)
            {
                ShowWelcomeForm(windowHandle, true);

                //Important to limit getting this on every call, when not filled in.
                BRASATECApp.AlreadyAskedForLicenseKeyThisSession = true;
            }
        }

        /// <summary>
        /// Stops silently when no newer version is returned or when its BuildDate is not later than
        /// InstalledBuildDate; an equal build date counts as up to date. Otherwise it asks the
        /// user, downloads on Yes, and shows the result message with an information or error icon.
        /// </summary>
        async void CheckForUpdates(IntPtr windowHandle)
        {
            var newestVersion = BRASATECApp.CheckForUpdates();

            if(newestVersion == null)
                return;

            if(newestVersion.BuildDate <= BRASATECApp.InstalledBuildDate)
                return;

            var dlgResult = BRASATECUpdateAsker.Show(BRASATECApp.Name, newestVersion, windowHandle);
            if (dlgResult != ButtonResult.Yes)
                return;

            //Await Download and Install
            var DownloadResponse = await BRASATECApp.DownloadUpdatesAsync(true);
            if (DownloadResponse.Item1)
            {
                var dlgResponse = System.Windows.Forms.MessageBox.Show(DownloadResponse.Item2, "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
            }
            else
            {
                var dlgResponse = System.Windows.Forms.MessageBox.Show(DownloadResponse.Item2, "BRASATEC Tools", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }
    }

    /// <summary>
    /// Creates a SingleActiveRegion, so only one view is active at a time, and that view's tab is
    /// what OnNavigationServiceNavigated selects.
    /// </summary>
    public class BRASATECTabControlRegionAdapter : RegionAdapterBase<BRASATECTabControl>
    {
        BRASATECTabControl _regionTarget;

        public BRASATECTabControlRegionAdapter(IRegionBehaviorFactory behaviorFactory) : base(behaviorFactory) { }
        /// <summary>
        /// Matches the first active view against each tab's Content; if no tab holds that view,
        /// SelectedItem becomes null.
        /// </summary>
        void OnNavigationServiceNavigated(Object sender, RegionNavigationEventArgs e)
        {
            var activeView = e.NavigationContext.NavigationService.Region.ActiveViews.FirstOrDefault();
            if (activeView != null)
                _regionTarget.SelectedItem = _regionTarget.Items.Cast<BRASATECTabItem>().ToList().FirstOrDefault(i => i.Content == activeView);
        }
        void OnViewsCollectionChanged(Object sender, NotifyCollectionChangedEventArgs e)
        {
            // Only Add actions create tabs; other collection changes leave the tab list as it is.
            switch (e.Action)
            {
                case NotifyCollectionChangedAction.Add:

                    foreach (FrameworkElement item in e.NewItems)
                    {
                        var tab = new BRASATECTabItem();

                        // The header comes from a Title property on the view's DataContext, read
                        // by reflection; a null DataContext or a missing Title gives the header
                        // "New Tab".
                        var titleProp = item.DataContext?.GetType().GetProperty("Title");
                        object title = titleProp == null ? "New Tab" : titleProp.GetValue(item.DataContext);

                        tab.Header = title;
                        tab.Content = item;
                        _regionTarget.Items.Add(tab);
                    }
                    break;
            }
        }
        /// <summary>
        /// Stores the target control in a single field, so each adapter instance serves only the
        /// last control it adapted.
        /// </summary>
        protected override void Adapt(IRegion region, BRASATECTabControl regionTarget)
        {
            _regionTarget = regionTarget;
            region.Views.CollectionChanged += OnViewsCollectionChanged;
            region.NavigationService.Navigated += OnNavigationServiceNavigated;
        }

        protected override IRegion CreateRegion()
        {
            return new SingleActiveRegion();
        }
    }
}
