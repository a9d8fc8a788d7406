// Stand-in for Office's ribbon types: the members that the add-in's ribbons use. The host shows
// them in its mail windows; layout calls do nothing here.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;

namespace Microsoft.Office.Core
{
    public enum RibbonControlSize { RibbonControlSizeRegular, RibbonControlSizeLarge }
}

namespace Microsoft.Office.Tools.Ribbon
{
    public enum RibbonControlIdType { Custom, Office }

    public class RibbonControlId
    {
        public RibbonControlIdType ControlIdType { get; set; }
    }

    public class RibbonUIEventArgs : EventArgs { }

    public class RibbonControlEventArgs : EventArgs { }

    public class OfficeRibbon : Component
    {
        public string Name { get; set; }
        public string RibbonType { get; set; }
        public List<RibbonTab> Tabs { get; private set; }
        public event EventHandler<RibbonUIEventArgs> Load;
        public event EventHandler Close;

        public OfficeRibbon() { Tabs = new List<RibbonTab>(); }
        public void SuspendLayout() { }
        public void ResumeLayout(bool performLayout) { }
        /// <summary>
        /// Office raises Load and Close itself and has no such public methods; here they fire only
        /// when the host calls them.
        /// </summary>
        public void RaiseLoad() { if (Load != null) Load(this, new RibbonUIEventArgs()); }
        public void RaiseClose() { if (Close != null) Close(this, EventArgs.Empty); }
    }

    public class RibbonComponent
    {
        public string Name { get; set; }
        public string Label { get; set; }
        public void SuspendLayout() { }
        public void ResumeLayout(bool performLayout) { }
        public void PerformLayout() { }
    }

    public class RibbonTab : RibbonComponent
    {
        public RibbonControlId ControlId { get; private set; }
        public List<RibbonGroup> Groups { get; private set; }
        public RibbonTab() { ControlId = new RibbonControlId(); Groups = new List<RibbonGroup>(); }
    }

    public class RibbonGroup : RibbonComponent
    {
        public List<RibbonControl> Items { get; private set; }
        public RibbonGroup() { Items = new List<RibbonControl>(); }
    }

    public class RibbonControl : RibbonComponent
    {
        public bool Enabled { get; set; }
        public bool Visible { get; set; }
        public event EventHandler<RibbonControlEventArgs> Click;

        public RibbonControl() { Enabled = true; Visible = true; }

        /// <summary>A click of the user's: raises Click.</summary>
        public virtual void PerformClick() { if (Click != null) Click(this, new RibbonControlEventArgs()); }
    }

    public class RibbonButton : RibbonControl
    {
        public Microsoft.Office.Core.RibbonControlSize ControlSize { get; set; }
        public Image Image { get; set; }
        public bool ShowImage { get; set; }
        public string SuperTip { get; set; }
    }

    public class RibbonCheckBox : RibbonButton
    {
        public bool Checked { get; set; }

        /// <summary>As in Office, the click flips Checked before Click is raised.</summary>
        public override void PerformClick()
        {
            Checked = !Checked;
            base.PerformClick();
        }
    }

    public class RibbonToggleButton : RibbonCheckBox { }

    public class RibbonDropDownItem
    {
        public string Label { get; set; }
    }

    public class RibbonGallery : RibbonButton
    {
        public int ColumnCount { get; set; }
        public List<RibbonDropDownItem> Items { get; private set; }
        public RibbonGallery() { Items = new List<RibbonDropDownItem>(); }
    }

    public class RibbonBox : RibbonControl { }

    public class RibbonLabel : RibbonControl { }

    /// <summary>The ribbons of one window, or of every window.</summary>
    public class RibbonReadOnlyCollection
    {
        IList<OfficeRibbon> ribbons = new OfficeRibbon[0];

        protected T GetRibbon<T>() where T : OfficeRibbon { return ribbons.OfType<T>().FirstOrDefault(); }

        protected T GetRibbonContextCollection<T>(object window) where T : RibbonReadOnlyCollection, new()
        {
            var inspector = window as Microsoft.Office.Interop.Outlook.Inspector;
            return new T { ribbons = inspector == null ? new OfficeRibbon[0] : inspector.Ribbons };
        }
    }
}
