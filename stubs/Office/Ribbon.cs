// Stands in for the Office ribbon callback interfaces (Microsoft.Office.Core) that a host calls on an add-in's ribbon.
namespace Microsoft.Office.Core
{
    /// <summary>Implemented by an add-in's ribbon; the host asks it for the ribbon XML.</summary>
    public interface IRibbonExtensibility
    {
        string GetCustomUI(string RibbonID);
    }

    /// <summary>The loaded ribbon, handed to the onLoad callback.</summary>
    public interface IRibbonUI
    {
        void Invalidate();
        void InvalidateControl(string ControlID);
    }

    /// <summary>The control whose callback runs.</summary>
    public interface IRibbonControl
    {
        string Id { get; }
        object Context { get; }
        string Tag { get; }
    }

    /// <summary>Plain ribbon state a host stand-in hands to callbacks: the control ids the add-in asked to refresh.</summary>
    public class HostRibbonUI : IRibbonUI
    {
        public System.Collections.Generic.List<string> Invalidated { get; } = new System.Collections.Generic.List<string>();
        public void Invalidate() => Invalidated.Add("*");
        public void InvalidateControl(string ControlID) => Invalidated.Add(ControlID);
    }

    /// <summary>Plain control a host stand-in passes to a callback.</summary>
    public class HostRibbonControl : IRibbonControl
    {
        public HostRibbonControl(string id, string tag = null, object context = null) { Id = id; Tag = tag; Context = context; }
        public string Id { get; }
        public object Context { get; }
        public string Tag { get; }
    }
}
