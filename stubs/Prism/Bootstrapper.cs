// Stands in for Prism (Prism.Wpf PrismBootstrapperBase, Prism.Unity PrismBootstrapper): container, modules, regions and shell start-up.
using System;
using System.IO;
using System.Windows;
using Prism.Events;
using Prism.Ioc;
using Prism.Modularity;
using Prism.Regions;
using Prism.Services.Dialogs;

namespace Prism
{
    /// <summary>
    /// Start-up runs in a fixed order: container, built-in singletons, the app's types, module
    /// catalog, region adapters and shell, then RegisterTypes and OnInitialized on each catalog
    /// module, and the shell is shown last. Unlike Prism, the catalog is always a new
    /// ModuleCatalog, every module in it starts at once, and only ContentControl gets a region
    /// adapter, where Prism also maps Selector and ItemsControl.
    /// </summary>
    public abstract class PrismBootstrapperBase
    {
        IContainerExtension _containerExtension;
        IModuleCatalog _moduleCatalog;

        public IContainerProvider Container => _containerExtension;

        protected DependencyObject Shell { get; set; }

        public void Run()
        {
            ContainerLocator.SetContainerExtension(CreateContainerExtension);
            _containerExtension = ContainerLocator.Current;
            _moduleCatalog = new ModuleCatalog();
            RegisterRequiredTypes(_containerExtension);
            RegisterTypes(_containerExtension);
            ConfigureModuleCatalog(_moduleCatalog);
            WithoutWpf(() => ConfigureRegionAdapterMappings(Container.Resolve<RegionAdapterMappings>()));
            DependencyObject shell = null;
            WithoutWpf(() => shell = CreateShell());
            if (shell != null)
            {
                RegionManager.SetRegionManager(shell, Container.Resolve<IRegionManager>());
                InitializeShell(shell);
            }
            foreach (var type in _moduleCatalog.Modules)
            {
                var module = (IModule)Container.Resolve(type);
                WithoutWpf(() => module.RegisterTypes(_containerExtension));
                WithoutWpf(() => module.OnInitialized(_containerExtension));
            }
            OnInitialized();
        }

        // Under Mono there is no PresentationFramework: a step whose code needs it (WPF shell, WPF region adapters, a module naming WPF views) is skipped.
        static void WithoutWpf(Action step)
        {
            try { step(); }
            catch (Exception e) when (e is TypeLoadException || e is FileNotFoundException) { }
        }

        protected abstract IContainerExtension CreateContainerExtension();

        protected virtual void RegisterRequiredTypes(IContainerRegistry containerRegistry)
        {
            containerRegistry.RegisterInstance(_moduleCatalog);
            containerRegistry.RegisterSingleton<IEventAggregator, EventAggregator>();
            containerRegistry.RegisterSingleton<IRegionManager, RegionManager>();
            containerRegistry.RegisterSingleton<IDialogService, DialogService>();
            containerRegistry.RegisterSingleton<RegionAdapterMappings>();
            containerRegistry.RegisterSingleton<RegionViewRegistry>();
            containerRegistry.RegisterSingleton<IRegionBehaviorFactory, RegionBehaviorFactory>();
        }

        protected abstract void RegisterTypes(IContainerRegistry containerRegistry);

        protected virtual void ConfigureModuleCatalog(IModuleCatalog moduleCatalog) { }

        protected virtual void ConfigureRegionAdapterMappings(RegionAdapterMappings regionAdapterMappings) => regionAdapterMappings.RegisterMapping(typeof(System.Windows.Controls.ContentControl), Container.Resolve<ContentControlRegionAdapter>());

        protected abstract DependencyObject CreateShell();

        protected virtual void InitializeShell(DependencyObject shell) { Shell = shell; }

        // Shows the shell window, if there is one.
        protected virtual void OnInitialized() => Shell?.GetType().GetMethod("Show", Type.EmptyTypes)?.Invoke(Shell, null);
    }
}

namespace Prism.Unity
{
    using Prism.Ioc;

    public abstract class PrismBootstrapper : PrismBootstrapperBase
    {
        protected override IContainerExtension CreateContainerExtension() => new UnityContainerExtension();
    }
}
