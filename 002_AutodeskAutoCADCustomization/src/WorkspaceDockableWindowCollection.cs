/*
 * Holds a workspace's dockable-window entries and can fill them from the host's registry.
 * PopulateFromRegistry reads each subkey under the product's DockingTools key and adds a window
 * for each class name that is not yet listed, using IndexOfClassName to skip duplicates. It marks
 * workspaces modified only when the owning workspace reports a CUI. Lookup by class name is
 * case-sensitive, while FindDockableWindow matches display names without regard to case.
 */
using System;
using Microsoft.Win32;
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
    [XmlType]
    public class WorkspaceDockableWindowCollection : CustomizationCollection
    {
        /// <summary>
        /// Marked as an XML attribute on an internal field.
        /// </summary>
        [XmlAttribute]
        internal String Name;

        // Constructor
        internal WorkspaceDockableWindowCollection() : base(null)
        { }

        internal WorkspaceDockableWindowCollection(Workspace owner) : base(owner)
        { }

        [XmlIgnore]
        public new Workspace Owner
        {
            get { return (Workspace)base.Owner; }
            set { base.Owner = value; }
        }

        /// <summary>
        /// adds the dockable windows listed in the registry to the workspace
        /// </summary>
        public void PopulateFromRegistry()
        {
            // Without host services there is no registry root to read, so nothing is added.
            if (CustomizationSection.HostServices == null) { return; }

            // OpenSubKey opens the key read-only, and a missing DockingTools key leaves the
            // collection unchanged.
            using (RegistryKey key1 = Registry.LocalMachine.OpenSubKey(CustomizationSection.HostServices.RegistryProductRootKey() + "\\DockingTools"))
            {
                if (key1 != null)
                {
                    string[] classNames = key1.GetSubKeyNames();
                    foreach (string className in classNames)
                    {
                        using (RegistryKey key = key1.OpenSubKey(className))
                        {
                            // The class-name check makes repeated calls add nothing new for
                            // windows that are already listed.
                            if (IndexOfClassName(className) == -1)
                            {
                                // The Name and Command values are cast to string, so a missing
                                // value gives null and a value of another type throws
                                // InvalidCastException.
                                new WorkspaceDockableWindow(
                                    Owner,
                                    className,
                                    (string)key.GetValue("Name"),
                                    (string)key.GetValue("Command"));

                                if (Owner.GetCUI() != null)
                                {
                                    Owner.CustomizationSection.SetWorkspacesAreModified();
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// gets the index of the workspace window from its class name
        /// </summary>
        public int IndexOfClassName(string className)
        {
            int i, Cnt;
            for (i = 0, Cnt = this.Count; i < Cnt; i++)
            {
                // The two-argument string.Compare is case-sensitive, so class names differing only
                // by case count as different windows.
                if (string.Compare(className, ((WorkspaceDockableWindow)this.List[i]).ClassName) == 0)
                    return (i);
            }

            return (-1);
        }

        internal override void PostProcessCollection(CustomizationElement owner)
        {
            // The base call runs first, and its cast throws if the owner is not a Workspace; each
            // window is then post-processed against Owner.
            base.PostProcessCollection((Workspace)owner);

            foreach (WorkspaceDockableWindow win in List)
            {
                win.PostProcess(Owner);
            }
        }

        protected override void OnValidate(object value)
        {
            base.OnValidate(value);
            if (!(value is WorkspaceDockableWindow))
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
        }

        // Add: appends a WorkspaceDockableWindow object
        public void Add(WorkspaceDockableWindow workspaceDockableWindow)
        {
            // Outside parsing, a window that is already listed is ignored; while parsing, no
            // duplicate check is made.
            if ((!CustomizationSection.IsParsing) && (Contains(workspaceDockableWindow)))
                return;

            OnInsert(List.Count, workspaceDockableWindow);
            List.Add(workspaceDockableWindow);
        }

        // RemoveAt: removes a WorkspaceDockableWindow object
        public void Remove(int index)
        {
            List.RemoveAt(index);
        }

        // Remove: removes a WorkspaceDockableWindow object
        public void Remove(WorkspaceDockableWindow workspaceDockableWindow)
        {
            if (List.Contains(workspaceDockableWindow))
                List.Remove(workspaceDockableWindow);
        }

        // Item: returns or sets a WorkspaceDockableWindow object
        public WorkspaceDockableWindow this[int index]
        {
            get { return ((WorkspaceDockableWindow)List[index]); }
            set { List[index] = value; }
        }

        // Insert: inserts a WorkspaceDockableWindow object at a given index
        public void Insert(int index, WorkspaceDockableWindow value)
        {
            List.Insert(index, value);
        }

        // IndexOf: returns the index of a given WorkspaceDockableWindow object
        public int IndexOf(WorkspaceDockableWindow value)
        {
            return (List.IndexOf(value));
        }

        // Contains: returns true if this collection contains a given WorkspaceDockableWindow object
        public bool Contains(WorkspaceDockableWindow value)
        {
            return (List.Contains(value));
        }

        // CopyTo: copies the collection into an Array starting at a given index
        public void CopyTo(WorkspaceDockableWindow[] array, int index)
        {
            List.CopyTo(array, index);
        }

        public WorkspaceDockableWindow FindDockableWindow(string windowName)
        {
            // A null name returns null at once, and windows with a null Name are skipped; matching
            // is case-insensitive and returns the first hit.
            if (windowName == null)
                return null;
            foreach (WorkspaceDockableWindow window in List)
            {
                if (window.Name != null && Util.IsEqualNoCase(window.Name, windowName))
                    return window;
            }
            return null;
        }
    }
}
