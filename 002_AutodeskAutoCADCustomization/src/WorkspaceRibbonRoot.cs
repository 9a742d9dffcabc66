using System;
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Holds the tab references of a workspace ribbon root. Every element must be a
    /// WSRibbonTabSourceReference.
    /// </summary>
    [XmlType]
    public class WorkspaceRibbonTabCollection : CustomizationCollection
    {
        internal WorkspaceRibbonTabCollection() : base(null) { }

        internal WorkspaceRibbonTabCollection(WSRibbonRoot owner) : base(owner) { }

        [XmlIgnore]
        public new WSRibbonRoot Owner
        {
            get { return (WSRibbonRoot)base.Owner; }
            set { base.Owner = value; }
        }

        internal override void PostProcessCollection(CustomizationElement owner)
        {
            // The base handles the owner first. Each tab reference is then post-processed against
            // the root.
            base.PostProcessCollection((WSRibbonRoot)owner);
            foreach (WSRibbonTabSourceReference tab in List)
            {
                tab.PostProcess(Owner);
            }
        }

        protected override void OnValidate(object value)
        {
            base.OnValidate(value);
            if (!(value is WSRibbonTabSourceReference))
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
        }

        // Add: appends a WSRibbonTabSourceReference object
        public void Add(WSRibbonTabSourceReference wsTab)
        {
            // Outside parsing, adding a tab reference that is already present does nothing. During
            // parsing, duplicates are kept in file order.
            if ((!CustomizationSection.IsParsing) && (Contains(wsTab)))
                return;

            // The insert hook runs with the append position before the item is stored.
            OnInsert(List.Count, wsTab);
            List.Add(wsTab);
        }

        // RemoveAt: removes a WSRibbonTabSourceReference object
        public void Remove(int index)
        {
            List.RemoveAt(index);
        }

        // Remove: removes a WSRibbonTabSourceReference object
        public void Remove(WSRibbonTabSourceReference wsTab)
        {
            if (List.Contains(wsTab))
                List.Remove(wsTab);
        }

        // Item: returns or sets a WSRibbonTabSourceReference object
        public WSRibbonTabSourceReference this[int index]
        {
            get { return ((WSRibbonTabSourceReference)List[index]); }
            set { List[index] = value; }
        }

        // Insert: inserts a WSRibbonTabSourceReference object at a given index
        public void Insert(int index, WSRibbonTabSourceReference value)
        {
            List.Insert(index, value);
        }

        // IndexOf: returns the index of a given WSRibbonTabSourceReference object
        public int IndexOf(WSRibbonTabSourceReference value)
        {
            return (List.IndexOf(value));
        }

        // Contains: returns true if this collection contains a given WSRibbonTabSourceReference object
        public bool Contains(WSRibbonTabSourceReference value)
        {
            return (List.Contains(value));
        }

        // CopyTo: copies the collection into an Array starting at a given index
        public void CopyTo(WSRibbonTabSourceReference[] array, int index)
        {
            List.CopyTo(array, index);
        }
    }

    /// <summary>
    /// Holds the panel references of one workspace ribbon tab. Every element must be a
    /// WSRibbonPanelSourceReference.
    /// </summary>
    [XmlType]
    public class WorkspaceRibbonPanelCollection : CustomizationCollection
    {
        internal WorkspaceRibbonPanelCollection() : base(null) { }

        internal WorkspaceRibbonPanelCollection(WSRibbonTabSourceReference owner) : base(owner) { }

        [XmlIgnore]
        public new WSRibbonTabSourceReference Owner
        {
            get { return (WSRibbonTabSourceReference)base.Owner; }
            set { base.Owner = value; }
        }

        internal override void PostProcessCollection(CustomizationElement owner)
        {
            // Each panel is post-processed only after the base has set the owning tab reference.
            base.PostProcessCollection((WSRibbonTabSourceReference)owner);
            foreach (WSRibbonPanelSourceReference panel in List)
            {
                panel.PostProcess(Owner);
            }
        }

        protected override void OnValidate(object value)
        {
            base.OnValidate(value);
            if (!(value is WSRibbonPanelSourceReference))
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
        }

        // Add: appends a WSRibbonPanelSourceReference object
        public void Add(WSRibbonPanelSourceReference wsPanel)
        {
            // Outside parsing, adding a panel that is already present does nothing. During
            // parsing, every panel read is appended.
            if ((!CustomizationSection.IsParsing) && (Contains(wsPanel)))
                return;

            // The insert hook is invoked before the list append, the same as for the other typed
            // collections.
            OnInsert(List.Count, wsPanel);
            List.Add(wsPanel);
        }

        // RemoveAt: removes a WSRibbonPanelSourceReference object
        public void Remove(int index)
        {
            List.RemoveAt(index);
        }

        // Remove: removes a WSRibbonPanelSourceReference object
        public void Remove(WSRibbonPanelSourceReference panel)
        {
            if (List.Contains(panel))
                List.Remove(panel);
        }

        // Item: returns or sets a WSRibbonPanelSourceReference object
        public WSRibbonPanelSourceReference this[int index]
        {
            get { return ((WSRibbonPanelSourceReference)List[index]); }
            set { List[index] = value; }
        }

        // Insert: inserts a WSRibbonPanelSourceReference object at a given index
        public void Insert(int index, WSRibbonPanelSourceReference value)
        {
            List.Insert(index, value);
        }

        // IndexOf: returns the index of a given WSRibbonPanelSourceReference object
        public int IndexOf(WSRibbonPanelSourceReference value)
        {
            return (List.IndexOf(value));
        }

        // Contains: returns true if this collection contains a given WSRibbonPanelSourceReference object
        public bool Contains(WSRibbonPanelSourceReference value)
        {
            return (List.Contains(value));
        }

        // CopyTo: copies the collection into an Array starting at a given index
        public void CopyTo(WSRibbonPanelSourceReference[] array, int index)
        {
            List.CopyTo(array, index);
        }
    }
}
