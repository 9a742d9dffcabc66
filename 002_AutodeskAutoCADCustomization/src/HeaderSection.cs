using System;
using System.Collections;
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// The Header of a customization file: the common configuration (partial menu files), the
    /// workspaces with their configurations, and the file references.
    /// </summary>
    [XmlType("Header")]
    public class HeaderSection : CustomizationElement
    {
        private readonly CommonConfiguration _commonConfiguration;
        private readonly WorkspaceCollection _workspaces;

        internal HeaderSection(CustomizationSection parent) : base(parent)
        {
            _commonConfiguration = new CommonConfiguration(this);
            _workspaces = new WorkspaceCollection(this);
        }

        public CommonConfiguration CommonConfiguration
        {
            get { return _commonConfiguration; }
        }

        public WorkspaceCollection Workspaces
        {
            get { return _workspaces; }
        }

        internal FileReferences FileReferences { get; set; }

        [XmlIgnore]
        public new CustomizationSection Parent
        {
            get { return (CustomizationSection)base.Parent; }
            set { base.Parent = value; }
        }

        /// <summary>A change here marks the header part of the file modified.</summary>
        public override void SetIsModified()
        {
            if (Parent != null)
                Parent.SetHeaderSectionIsModified();
        }

        internal override void PostProcess(ElementBase parent)
        {
            base.PostProcess(parent);
            _commonConfiguration.PostProcess(this);
            _workspaces.PostProcessCollection(this);
        }
    }

    /// <summary>The CommonConfiguration element: the common items.</summary>
    public class CommonConfiguration : CustomizationElement
    {
        private CommonItems _commonItems;

        internal CommonConfiguration(HeaderSection parent) : base(parent)
        {
            _commonItems = new CommonItems(this);
        }

        internal CommonItems CommonItems
        {
            get { return _commonItems; }
            set { _commonItems = value; }
        }

        internal override void PostProcess(ElementBase parent)
        {
            base.PostProcess(parent);
            if (_commonItems == null)
                _commonItems = new CommonItems(this);
            _commonItems.PostProcess(this);
        }
    }

    /// <summary>The check state of a quick property: 0 is the standard (unselected) state.</summary>
    internal static class ElementState
    {
        public const int Standard = 0;
    }

    /// <summary>Which workspace item is shown: 1 shows it.</summary>
    public static class WorkspaceItemDisplay
    {
        public const int Hidden = 0;
        public const int Primary = 1;
    }

    /// <summary>
    /// How a workspace is offered: shown in the workspace list (Display) and whether it is the
    /// My Workspace. Configurations are kept sorted by name; a configuration compares by name.
    /// </summary>
    [XmlType]
    public class WorkspaceConfig : CustomizationElement, IComparer
    {
        private XlateString _name;

        internal WorkspaceConfig() : base(null) { }

        public WorkspaceConfig(HeaderSection parent, string name, bool display, bool myWorkspace) : base(null)
        {
            Parent = parent;
            _name = new XlateString(name);
            Display = display;
            this.myWorkspace = myWorkspace;
        }

        [XmlAttribute]
        public bool Display { get; set; }

        [XmlAttribute]
        public bool myWorkspace { get; set; }

        [XmlIgnore]
        public string Name
        {
            get { return XlateString.ToString(_name); }
            set { _name = XlateString.Assign(this, _name, value); }
        }

        [XmlElement("Name")]
        internal XlateString SerializedName
        {
            get { return _name; }
            set { _name = value; }
        }

        public int Compare(object x, object y)
        {
            return string.Compare(((WorkspaceConfig)x).Name, ((WorkspaceConfig)y).Name, StringComparison.OrdinalIgnoreCase);
        }

        internal override string GetUIDPrefix()
        {
            return "WSC" + UserPrefix();
        }
    }

    /// <summary>The WorkspaceConfigRoot element: the workspace configurations, sorted by name.</summary>
    public class WorkspaceConfigurationCollection
    {
        private readonly ArrayList _configs = new ArrayList();

        internal WorkspaceConfigurationCollection(HeaderSection owner)
        {
            Owner = owner;
        }

        internal HeaderSection Owner { get; private set; }

        public ArrayList WorkspaceConfigs
        {
            get { return _configs; }
        }

        internal void PostProcess(HeaderSection owner)
        {
            if (owner != null)
                Owner = owner;
            _configs.Sort(new WorkspaceConfig());
            foreach (WorkspaceConfig config in _configs)
                if (Owner != null)
                    config.PostProcess(Owner);
        }
    }
}
