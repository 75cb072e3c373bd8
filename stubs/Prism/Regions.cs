// Stands in for Prism (Prism.Wpf regions): named regions on elements, view navigation by name, views registered with a region, region adapters.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using Prism.Common;
using Prism.Ioc;

namespace Prism.Regions
{
    public class NavigationParameters : ParametersBase
    {
        public NavigationParameters() { }
    }

    public interface IRegionBehaviorFactory { }

    public class RegionBehaviorFactory : IRegionBehaviorFactory { }

    public class NavigationContext
    {
        public NavigationContext(IRegionNavigationService navigationService, NavigationParameters parameters)
        {
            NavigationService = navigationService;
            Parameters = parameters ?? new NavigationParameters();
        }

        public IRegionNavigationService NavigationService { get; }

        public NavigationParameters Parameters { get; }
    }

    public interface INavigationAware
    {
        void OnNavigatedTo(NavigationContext navigationContext);
        bool IsNavigationTarget(NavigationContext navigationContext);
        void OnNavigatedFrom(NavigationContext navigationContext);
    }

    public class RegionNavigationEventArgs : EventArgs
    {
        public RegionNavigationEventArgs(NavigationContext navigationContext) { NavigationContext = navigationContext; }

        public NavigationContext NavigationContext { get; }
    }

    public interface IRegionNavigationService
    {
        IRegion Region { get; }
        event EventHandler<RegionNavigationEventArgs> Navigated;
    }

    public interface IViewsCollection : IEnumerable<object>, System.Collections.Specialized.INotifyCollectionChanged { }

    public class ViewsCollection : ObservableCollection<object>, IViewsCollection { }

    public interface IRegion
    {
        string Name { get; set; }
        IViewsCollection Views { get; }
        IViewsCollection ActiveViews { get; }
        IRegionNavigationService NavigationService { get; }
        void RequestNavigate(string source);
        void RequestNavigate(string source, NavigationParameters navigationParameters);
        void Add(object view);
        void Activate(object view);
    }

    // All views added stay active; SingleActiveRegion keeps one.
    public class Region : IRegion, IRegionNavigationService
    {
        readonly ViewsCollection _views = new ViewsCollection(), _active = new ViewsCollection();

        public string Name { get; set; }
        public IViewsCollection Views => _views;
        public IViewsCollection ActiveViews => _active;
        public IRegionNavigationService NavigationService => this;
        IRegion IRegionNavigationService.Region => this;
        public event EventHandler<RegionNavigationEventArgs> Navigated;

        public void RequestNavigate(string source) => RequestNavigate(source, null);

        public void RequestNavigate(string source, NavigationParameters navigationParameters)
        {
            var context = new NavigationContext(this, navigationParameters);
            // The source is matched only as a bare type name; Prism also takes a URI whose query
            // becomes navigation parameters, so "View?id=1" finds nothing here.
            var view = _views.FirstOrDefault(v => v.GetType().Name == source && Aware(v).All(a => a.IsNavigationTarget(context)))
                       ?? ContainerLocator.Container.Resolve(typeof(object), source);
            // Navigation runs synchronously here, with no journal and no IConfirmNavigationRequest
            // veto, both of which Prism's navigation service applies.
            foreach (var old in _active.ToList()) foreach (var a in Aware(old)) a.OnNavigatedFrom(context);
            if (!_views.Contains(view)) _views.Add(view);
            Activate(view);
            foreach (var a in Aware(view)) a.OnNavigatedTo(context);
            Navigated?.Invoke(this, new RegionNavigationEventArgs(context));
        }

        /// <summary>
        /// A view that is already in the region is added again; Prism throws
        /// InvalidOperationException instead.
        /// </summary>
        public void Add(object view) => _views.Add(view);

        /// <summary>
        /// A view that is not in Views is still made active; Prism throws ArgumentException for it.
        /// </summary>
        public virtual void Activate(object view) { if (!_active.Contains(view)) _active.Add(view); }

        protected void Deactivate(object view) => _active.Remove(view);

        // The view and its DataContext, where they take part in navigation.
        static IEnumerable<INavigationAware> Aware(object view)
        {
            var dataContext = view.GetType().GetProperty("DataContext")?.GetValue(view);
            return new[] { view, dataContext }.OfType<INavigationAware>().Distinct();
        }
    }

    public class SingleActiveRegion : Region
    {
        public override void Activate(object view)
        {
            foreach (var v in ActiveViews.Where(v => v != view).ToList()) Deactivate(v);
            base.Activate(view);
        }
    }

    public interface IRegionCollection : IEnumerable<IRegion>
    {
        IRegion this[string regionName] { get; }
        void Add(IRegion region);
        bool Remove(string regionName);
        bool ContainsRegionWithName(string regionName);
    }

    public interface IRegionManager
    {
        IRegionCollection Regions { get; }
        void RequestNavigate(string regionName, string source);
    }

    public class RegionManager : IRegionManager
    {
        class RegionCollection : List<IRegion>, IRegionCollection
        {
            public IRegion this[string regionName] => this.FirstOrDefault(r => r.Name == regionName) ?? throw new KeyNotFoundException($"The region manager does not contain the {regionName} region.");
            public new void Add(IRegion region)
            {
                if (ContainsRegionWithName(region.Name)) throw new ArgumentException($"Region with the given name is already registered: {region.Name}");
                base.Add(region);
            }
            public bool Remove(string regionName) => RemoveAll(r => r.Name == regionName) > 0;
            public bool ContainsRegionWithName(string regionName) => this.Any(r => r.Name == regionName);
        }

        public IRegionCollection Regions { get; } = new RegionCollection();

        public void RequestNavigate(string regionName, string source) => Regions[regionName].RequestNavigate(source);

        public static readonly DependencyProperty RegionManagerProperty = DependencyProperty.RegisterAttached("RegionManager", typeof(IRegionManager), typeof(RegionManager));

        public static readonly DependencyProperty RegionNameProperty = DependencyProperty.RegisterAttached("RegionName", typeof(string), typeof(RegionManager));

        static readonly DependencyProperty RegionProperty = DependencyProperty.RegisterAttached("Region", typeof(IRegion), typeof(RegionManager));

        public static void SetRegionManager(DependencyObject target, IRegionManager value) { target.SetValue(RegionManagerProperty, value); CreateRegion(target); }

        public static IRegionManager GetRegionManager(DependencyObject target) => (IRegionManager)target.GetValue(RegionManagerProperty);

        public static void SetRegionName(DependencyObject regionTarget, string regionName) { regionTarget.SetValue(RegionNameProperty, regionName); CreateRegion(regionTarget); }

        public static string GetRegionName(DependencyObject regionTarget) => (string)regionTarget.GetValue(RegionNameProperty);

        // Once an element has both a region manager and a region name, its one region is made through the adapter mapped to its type.
        static void CreateRegion(DependencyObject d)
        {
            var manager = GetRegionManager(d);
            var name = GetRegionName(d);
            // Both attached values must be set on the same element; Prism also finds a region
            // manager that is set on an ancestor element.
            if (manager == null || name == null || d.GetValue(RegionProperty) != null) return;
            var adapter = ContainerLocator.Container?.Resolve<RegionAdapterMappings>().GetMapping(d.GetType());
            // When no adapter is mapped, a plain Region is made here; Prism's GetMapping throws
            // KeyNotFoundException instead.
            var region = adapter?.Initialize(d, name) ?? new Region { Name = name };
            manager.Regions.Add(region);
            d.SetValue(RegionProperty, region);
            foreach (var view in ContainerLocator.Container?.Resolve<RegionViewRegistry>().GetContents(name) ?? Enumerable.Empty<object>()) region.Add(view);
        }
    }

    // The views registered by region name (RegisterViewWithRegion); each is built by the container when a region of that name appears.
    public class RegionViewRegistry
    {
        readonly List<(string RegionName, Type ViewType)> _views = new List<(string RegionName, Type ViewType)>();

        /// <summary>
        /// The view is only recorded for regions made later; Prism also adds it at once to an
        /// existing region of that name.
        /// </summary>
        public void RegisterViewWithRegion(string regionName, Type viewType) => _views.Add((regionName, viewType));

        public IEnumerable<object> GetContents(string regionName) => _views.Where(v => v.RegionName == regionName).Select(v => ContainerLocator.Container.Resolve(v.ViewType)).ToList();
    }

    public static class RegionManagerExtensions
    {
        public static IRegionManager RegisterViewWithRegion(this IRegionManager regionManager, string regionName, Type viewType)
        {
            ContainerLocator.Container.Resolve<RegionViewRegistry>().RegisterViewWithRegion(regionName, viewType);
            return regionManager;
        }
    }

    public interface IRegionAdapter
    {
        IRegion Initialize(object regionTarget, string regionName);
    }

    public abstract class RegionAdapterBase<T> : IRegionAdapter where T : class
    {
        protected RegionAdapterBase(IRegionBehaviorFactory regionBehaviorFactory) { RegionBehaviorFactory = regionBehaviorFactory; }

        public IRegionBehaviorFactory RegionBehaviorFactory { get; }

        public IRegion Initialize(object regionTarget, string regionName)
        {
            // No region behaviors are attached, and the behavior factory is only stored, unlike
            // Prism's Initialize.
            var region = CreateRegion();
            region.Name = regionName;
            Adapt(region, (T)regionTarget);
            return region;
        }

        protected abstract void Adapt(IRegion region, T regionTarget);

        protected abstract IRegion CreateRegion();
    }

    // A ContentControl shows the region's active view; the first view added is activated while none is.
    public class ContentControlRegionAdapter : RegionAdapterBase<ContentControl>
    {
        public ContentControlRegionAdapter(IRegionBehaviorFactory regionBehaviorFactory) : base(regionBehaviorFactory) { }

        protected override void Adapt(IRegion region, ContentControl regionTarget)
        {
            // Content already set on the control is overwritten; Prism's adapter throws
            // InvalidOperationException when the ContentControl already has content or a Content
            // binding.
            region.ActiveViews.CollectionChanged += (s, e) => regionTarget.Content = region.ActiveViews.FirstOrDefault();
            region.Views.CollectionChanged += (s, e) => { if (e.NewItems != null && !region.ActiveViews.Any()) region.Activate(e.NewItems[0]); };
        }

        protected override IRegion CreateRegion() => new SingleActiveRegion();
    }

    public class RegionAdapterMappings
    {
        readonly Dictionary<Type, IRegionAdapter> _mappings = new Dictionary<Type, IRegionAdapter>();

        public void RegisterMapping(Type controlType, IRegionAdapter adapter) => _mappings.Add(controlType, adapter);

        // The adapter of the type or of its nearest mapped base type; null when none is mapped.
        public IRegionAdapter GetMapping(Type controlType)
        {
            for (var t = controlType; t != null; t = t.BaseType) if (_mappings.TryGetValue(t, out var a)) return a;
            return null;
        }
    }
}
