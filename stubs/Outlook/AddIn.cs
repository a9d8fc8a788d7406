// Stand-in for Office's add-in runtime: the add-in base class that the host starts, and the form
// region collections. This host has no form regions.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace Microsoft.Office.Tools.Outlook
{
    public interface IFormRegion { }

    public class FormRegionReadOnlyCollection : ReadOnlyCollection<IFormRegion>
    {
        public FormRegionReadOnlyCollection() : base(new List<IFormRegion>()) { }
        public FormRegionReadOnlyCollection(IList<IFormRegion> list) : base(list) { }
    }

    public class OutlookAddIn
    {
        public Microsoft.Office.Interop.Outlook.Application Application { get; private set; }
        public event EventHandler Startup;

        /// <summary>Hands the add-in the host's Application and raises Startup.</summary>
        public void Start(Microsoft.Office.Interop.Outlook.Application application)
        {
            Application = application;
            if (Startup != null) Startup(this, EventArgs.Empty);
        }

        public T GetFormRegions<T>(object window) where T : FormRegionReadOnlyCollection, new() { return new T(); }
    }
}
