// Stands in for the VSTO runtime's add-in base, factory and custom task panes (Microsoft.Office.Tools): plain classes
// holding state. A host stand-in makes a Factory, builds the add-in with an IServiceProvider that hands out its
// application object, then calls Start() (startup + ribbons loaded) and Stop().
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using Microsoft.Office.Core;
using Microsoft.Office.Tools.Ribbon;

namespace Microsoft.VisualStudio.Tools.Applications.Runtime
{
    [AttributeUsage(AttributeTargets.Class)]
    public sealed class StartupObjectAttribute : Attribute
    {
        public StartupObjectAttribute(int index) { Index = index; }
        public int Index { get; }
    }
}

namespace Microsoft.Office.Tools
{
    public class Factory
    {
        readonly RibbonFactory ribbonFactory = new RibbonFactory();
        public RibbonFactory GetRibbonFactory() => ribbonFactory;
        /// <summary>
        /// Every argument is ignored and an empty, unbound collection is returned, whereas the VSTO
        /// runtime ties the collection to the host application's windows.
        /// </summary>
        public CustomTaskPaneCollection CreateCustomTaskPaneCollection(object hostItemProvider, object serviceProvider, string primaryCookie, string identifier, object containerComponent) => new CustomTaskPaneCollection();
    }

    /// <summary>VSTO's cached-data host; the stand-in keeps no cached data, so AddInBase.DataHost is null.</summary>
    public abstract class CachedDataHost
    {
        public abstract bool IsCacheInitialized { get; }
        public abstract void FillCachedData(object hostObject);
        public abstract void StartCaching(object hostObject, string memberName);
        public abstract void StopCaching(object hostObject, string memberName);
        public abstract bool IsCached(object hostObject, string memberName);
        public abstract bool NeedsFill(object hostObject, string memberName);
    }

    public abstract class AddInBase : System.ComponentModel.Component
    {
        readonly IServiceProvider serviceProvider;

        protected AddInBase(Factory factory, IServiceProvider serviceProvider, string primaryCookie, string identifier)
        {
            Factory = factory;
            this.serviceProvider = serviceProvider;
        }

        public Factory Factory { get; }
        public event EventHandler Startup;
        public event EventHandler Shutdown;
        protected CachedDataHost DataHost => null;
        /// <summary>The ribbons CreateRibbonObjects gave at Start, and the XML ribbon CreateRibbonExtensibilityObject gave.</summary>
        public IRibbonExtension[] Ribbons { get; private set; } = new IRibbonExtension[0];
        public IRibbonExtensibility RibbonExtensibility { get; private set; }

        /// <summary>The host's object for the type asked (e.g. its Application), from the service provider.</summary>
        protected T GetHostItem<T>(Type type, string primaryCookie) => (T)serviceProvider?.GetService(type);

        protected virtual void Initialize() { }
        protected virtual void InitializeDataBindings() { }
        protected virtual void FinishInitialization() { }
        protected virtual void OnStartup() => Startup?.Invoke(this, EventArgs.Empty);
        protected virtual void OnShutdown() => Shutdown?.Invoke(this, EventArgs.Empty);
        protected virtual IRibbonExtension[] CreateRibbonObjects() => new IRibbonExtension[0];
        protected virtual IRibbonExtensibility CreateRibbonExtensibilityObject() => null;
        /// <summary>
        /// BeginInit and EndInit do nothing in this stub.
        /// </summary>
        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>What the VSTO runtime does when the host loads the add-in: initialise, start up, load the ribbons.</summary>
        public void Start()
        {
            Initialize();
            InitializeDataBindings();
            FinishInitialization();
            Ribbons = CreateRibbonObjects() ?? new IRibbonExtension[0];
            foreach (var r in Ribbons) (r as RibbonBase)?.RaiseLoad();
            RibbonExtensibility = CreateRibbonExtensibilityObject();
        }

        public void Stop() => OnShutdown();
    }

    public class CustomTaskPane : IDisposable
    {
        internal CustomTaskPaneCollection Owner;
        bool visible;
        MsoCTPDockPosition dockPosition = MsoCTPDockPosition.msoCTPDockPositionRight;

        public UserControl Control { get; internal set; }
        public string Title { get; internal set; }
        public object Window { get; internal set; }
        public int Width { get; set; }
        public int Height { get; set; }
        public MsoCTPDockPositionRestrict DockPositionRestrict { get; set; }
        public event EventHandler VisibleChanged;
        public event EventHandler DockPositionChanged;

        public bool Visible
        {
            get => visible;
            set { if (visible == value) return; visible = value; VisibleChanged?.Invoke(this, EventArgs.Empty); }
        }

        public MsoCTPDockPosition DockPosition
        {
            get => dockPosition;
            set { if (dockPosition == value) return; dockPosition = value; DockPositionChanged?.Invoke(this, EventArgs.Empty); }
        }

        public void Dispose()
        {
            Owner?.Remove(this);
            Control?.Dispose();
        }
    }

    public class CustomTaskPaneCollection : IEnumerable<CustomTaskPane>, IDisposable
    {
        readonly List<CustomTaskPane> panes = new List<CustomTaskPane>();

        public int Count => panes.Count;
        public CustomTaskPane this[int index] => panes[index];

        public CustomTaskPane Add(UserControl control, string title) => Add(control, title, null);

        public CustomTaskPane Add(UserControl control, string title, object window)
        {
            var pane = new CustomTaskPane { Owner = this, Control = control, Title = title, Window = window, Width = control.Width, Height = control.Height };
            panes.Add(pane);
            return pane;
        }

        public bool Remove(CustomTaskPane customTaskPane) => panes.Remove(customTaskPane);
        public void BeginInit() { }
        public void EndInit() { }
        public void Dispose() { foreach (var p in panes.ToArray()) p.Dispose(); }
        public IEnumerator<CustomTaskPane> GetEnumerator() => panes.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
