/*
 * Holds a workspace's toolbar references and post-processes them after loading. A reference is
 * found only when both its menu group and its toolbar ID match, each compared case-insensitively.
 * Add skips references that are already listed unless parsing is in progress.
 */
using System;
using System.Xml.Serialization;
using Microsoft.Win32;

namespace Autodesk.AutoCAD.Customization
{
    [XmlType]
    public class WorkspaceToolbarCollection : CustomizationCollection
    {
        internal WorkspaceToolbarCollection() : base(null)
        { }

        internal WorkspaceToolbarCollection(Workspace owner) : base(owner)
        { }

        public new Workspace Owner
        {
            get { return (Workspace)base.Owner; }
            set { base.Owner = value; }
        }

        /// <summary>
        /// searches for a workspace toolbar of the proper guid string and returns null if none found
        /// </summary>
        public WorkspaceToolbar FindWorkspaceToolbar(string toolbarElementId, string menuGroup)
        {
            // Returns the first reference matching both values, so the same toolbar ID under
            // another menu group is not found; returns null when nothing matches.
            foreach (WorkspaceToolbar wstoolbar in this.List)
            {
                if (Util.IsEqualNoCase(wstoolbar.MenuGroup, menuGroup) && Util.IsEqualNoCase(wstoolbar.ToolbarId, toolbarElementId))
                    return (wstoolbar);
            }

            return (null);
        }


        internal override void PostProcessCollection(CustomizationElement ws)
        {
            base.PostProcessCollection((Workspace)ws);

            foreach (WorkspaceToolbar wstoolbar in List)
            {
                // Unlike the sibling collections, each toolbar is handed the ws parameter itself
                // rather than the Owner property.
                wstoolbar.PostProcess(ws);
            }
        }

        protected override void OnValidate(object value)
        {
            base.OnValidate(value);
            if (!(value is WorkspaceToolbar))
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
        }

        // Add: appends a WorkspaceToolbar object
        public void Add(WorkspaceToolbar workspaceToolbar)
        {
            // Outside parsing, a reference that is already listed is ignored; while parsing, no
            // duplicate check is made.
            if ((!CustomizationSection.IsParsing) && (Contains(workspaceToolbar)))
                return;

            OnInsert(List.Count, workspaceToolbar);
            List.Add(workspaceToolbar);
        }

        // RemoveAt: removes a WorkspaceToolbar object
        public void Remove(int index)
        {
            List.RemoveAt(index);
        }

        // Remove: removes a WorkspaceToolbar object
        public void Remove(WorkspaceToolbar workspaceToolbar)
        {
            if (List.Contains(workspaceToolbar))
                List.Remove(workspaceToolbar);
        }

        // Item: returns or sets a WorkspaceToolbar object
        public WorkspaceToolbar this[int index]
        {
            get { return ((WorkspaceToolbar)List[index]); }
            set { List[index] = value; }
        }

        public void Insert(int index, WorkspaceToolbar value)
        {
            List.Insert(index, value);
        }

        public int IndexOf(WorkspaceToolbar value)
        {
            return (List.IndexOf(value));
        }

        public bool Contains(WorkspaceToolbar value)
        {
            return (List.Contains(value));
        }

        public void CopyTo(WorkspaceToolbar[] array, int index)
        {
            List.CopyTo(array, index);
        }
    }
}
