// Stands in for the VSTO runtime's designer ribbon (Microsoft.Office.Tools.Ribbon): plain controls holding their state,
// with events a host stand-in raises (RibbonButton.PerformClick, RibbonBase.PerformClick(name), RibbonBase.RaiseLoad).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using Microsoft.Office.Core;

namespace Microsoft.Office.Tools.Ribbon
{
    public delegate void RibbonControlEventHandler(object sender, RibbonControlEventArgs e);
    public delegate void RibbonUIEventHandler(object sender, RibbonUIEventArgs e);

    public class RibbonControlEventArgs : EventArgs
    {
        public RibbonControlEventArgs(RibbonControl control) { Control = control; }
        public RibbonControl Control { get; }
    }

    public class RibbonUIEventArgs : EventArgs
    {
        public RibbonUIEventArgs(IRibbonUI ribbonUI) { RibbonUI = ribbonUI; }
        public IRibbonUI RibbonUI { get; }
    }

    public interface IRibbonExtension { }
    public enum RibbonBoxStyle { Horizontal, Vertical }

    /// <summary>State every designer control has; layout calls do nothing.</summary>
    public abstract class RibbonComponent
    {
        public string Name { get; set; }
        public object Tag { get; set; }
        public string Label { get; set; }
        public bool Visible { get; set; } = true;
        public bool Enabled { get; set; } = true;
        public string ScreenTip { get; set; }
        public string SuperTip { get; set; }
        public string OfficeImageId { get; set; }
        public Image Image { get; set; }
        public bool ShowImage { get; set; }
        public bool ShowLabel { get; set; } = true;
        public RibbonControlSize ControlSize { get; set; }
        public void SuspendLayout() { }
        public void ResumeLayout(bool performLayout) { }
        public void PerformLayout() { }
        /// <summary>Controls held by this one, for finding a control by name.</summary>
        internal virtual IEnumerable<RibbonComponent> Children => Enumerable.Empty<RibbonComponent>();
    }

    public abstract class RibbonControl : RibbonComponent { }

    public class RibbonButton : RibbonControl
    {
        public event RibbonControlEventHandler Click;
        /// <summary>What a user's click does: raises Click.</summary>
        public virtual void PerformClick() => Click?.Invoke(this, new RibbonControlEventArgs(this));
    }

    public class RibbonCheckBox : RibbonControl
    {
        public bool Checked { get; set; }
        public event RibbonControlEventHandler Click;
        public void PerformClick() { Checked = !Checked; Click?.Invoke(this, new RibbonControlEventArgs(this)); }
    }

    public class RibbonLabel : RibbonControl { }
    public class RibbonDropDownItem : RibbonComponent { }
    public class RibbonDialogLauncher : RibbonComponent { }

    public class RibbonComboBox : RibbonControl
    {
        public IList<RibbonDropDownItem> Items { get; } = new List<RibbonDropDownItem>();
        public string Text { get; set; }
        public event RibbonControlEventHandler TextChanged;
        /// <summary>What a user's typing or choosing does: sets Text and raises TextChanged (setting Text in code does not).</summary>
        public void ChangeText(string text) { Text = text; TextChanged?.Invoke(this, new RibbonControlEventArgs(this)); }
    }

    public class RibbonBox : RibbonControl
    {
        public RibbonBoxStyle BoxStyle { get; set; }
        public IList<RibbonControl> Items { get; } = new List<RibbonControl>();
        internal override IEnumerable<RibbonComponent> Children => Items;
    }

    public class RibbonMenu : RibbonControl
    {
        public bool Dynamic { get; set; }
        public RibbonControlSize ItemSize { get; set; }
        public IList<RibbonControl> Items { get; } = new List<RibbonControl>();
        internal override IEnumerable<RibbonComponent> Children => Items;
    }

    public class RibbonSplitButton : RibbonButton
    {
        public RibbonControlSize ItemSize { get; set; }
        public IList<RibbonControl> Items { get; } = new List<RibbonControl>();
        internal override IEnumerable<RibbonComponent> Children => Items;
    }

    public class RibbonGallery : RibbonControl
    {
        public bool Dynamic { get; set; }
        public IList<RibbonButton> Buttons { get; } = new List<RibbonButton>();
        public IList<RibbonDropDownItem> Items { get; } = new List<RibbonDropDownItem>();
        public event RibbonControlEventHandler ButtonClick;
        /// <summary>What a user's click on one of the gallery's buttons does: raises ButtonClick with that button as sender.</summary>
        public void PerformButtonClick(RibbonButton button) => ButtonClick?.Invoke(button, new RibbonControlEventArgs(button));
        internal override IEnumerable<RibbonComponent> Children => Buttons;
    }

    public class RibbonGroup : RibbonComponent
    {
        public IList<RibbonControl> Items { get; } = new List<RibbonControl>();
        public RibbonDialogLauncher DialogLauncher { get; set; }
        public event RibbonControlEventHandler DialogLauncherClick;
        public void PerformDialogLauncherClick() => DialogLauncherClick?.Invoke(this, new RibbonControlEventArgs(null));
        internal override IEnumerable<RibbonComponent> Children => Items;
    }

    public class RibbonTab : RibbonComponent
    {
        public IList<RibbonGroup> Groups { get; } = new List<RibbonGroup>();
        internal override IEnumerable<RibbonComponent> Children => Groups;
    }

    /// <summary>Makes the designer's controls and keeps the ribbons built on it, for RibbonCollectionBase.GetRibbon.</summary>
    public class RibbonFactory
    {
        internal readonly List<RibbonBase> Ribbons = new List<RibbonBase>();
        public RibbonBox CreateRibbonBox() => new RibbonBox();
        public RibbonButton CreateRibbonButton() => new RibbonButton();
        public RibbonCheckBox CreateRibbonCheckBox() => new RibbonCheckBox();
        public RibbonComboBox CreateRibbonComboBox() => new RibbonComboBox();
        public RibbonDialogLauncher CreateRibbonDialogLauncher() => new RibbonDialogLauncher();
        public RibbonDropDownItem CreateRibbonDropDownItem() => new RibbonDropDownItem();
        public RibbonGallery CreateRibbonGallery() => new RibbonGallery();
        public RibbonGroup CreateRibbonGroup() => new RibbonGroup();
        public RibbonLabel CreateRibbonLabel() => new RibbonLabel();
        public RibbonMenu CreateRibbonMenu() => new RibbonMenu();
        public RibbonSplitButton CreateRibbonSplitButton() => new RibbonSplitButton();
        public RibbonTab CreateRibbonTab() => new RibbonTab();
    }

    public class RibbonBase : System.ComponentModel.Component, IRibbonExtension
    {
        public RibbonBase(RibbonFactory factory)
        {
            Factory = factory;
            // Registering the ribbon here is what lets RibbonCollectionBase.GetRibbon and Ribbons
            // find it. The list is kept per factory, so a collection made on another factory never
            // sees this ribbon.
            factory.Ribbons.Add(this);
        }

        public RibbonFactory Factory { get; }
        public string Name { get; set; }
        public string RibbonType { get; set; }
        public IList<RibbonTab> Tabs { get; } = new List<RibbonTab>();
        /// <summary>
        /// Unlike the IRibbonUI that Office hands to a ribbon's Load, this one refreshes nothing.
        /// Invalidate and InvalidateControl only record the ids asked for, with Invalidate recorded
        /// as "*", so a caller can read afterwards which controls would have been queried again.
        /// </summary>
        public HostRibbonUI RibbonUI { get; } = new HostRibbonUI();
        public event RibbonUIEventHandler Load;
        public void SuspendLayout() { }
        public void ResumeLayout(bool performLayout) { }
        public void PerformLayout() { }

        /// <summary>What the host does once the ribbon is shown: raises Load.</summary>
        public void RaiseLoad() => Load?.Invoke(this, new RibbonUIEventArgs(RibbonUI));

        /// <summary>The control of that Name on any tab, group, box, menu, split button or gallery; null if none.</summary>
        public RibbonComponent FindControl(string name) => Find(Tabs, name, out _);

        static RibbonComponent Find(IEnumerable<RibbonComponent> items, string name, out RibbonComponent parent)
        {
            parent = null;
            foreach (var c in items)
            {
                if (c.Name == name) return c;
                var found = Find(c.Children, name, out parent);
                if (found != null) { parent = parent ?? c; return found; }
            }
            return null;
        }

        /// <summary>
        /// Clicks the named control as a user would: a button (or split button, or check box) raises Click, a button of a
        /// gallery raises the gallery's ButtonClick, a group raises DialogLauncherClick. False if no such clickable control.
        /// </summary>
        public bool PerformClick(string name)
        {
            var control = Find(Tabs, name, out var parent);
            if (parent is RibbonGallery gallery && control is RibbonButton galleryButton) gallery.PerformButtonClick(galleryButton);
            else if (control is RibbonButton button) button.PerformClick();
            else if (control is RibbonCheckBox check) check.PerformClick();
            else if (control is RibbonGroup group) group.PerformDialogLauncherClick();
            else return false;
            return true;
        }
    }

    public class RibbonCollectionBase
    {
        readonly RibbonFactory factory;
        public RibbonCollectionBase(RibbonFactory factory) { this.factory = factory; }
        public T GetRibbon<T>() where T : RibbonBase => factory.Ribbons.OfType<T>().FirstOrDefault();
        public IEnumerable<RibbonBase> Ribbons => factory.Ribbons;
    }
}
