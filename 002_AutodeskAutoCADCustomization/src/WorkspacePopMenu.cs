/*
 * Records that a pop menu, identified by element ID and menu group name, belongs to a workspace,
 * along with a numeric Display value. Every constructor that takes a parent appends the object to
 * the Workspace's WorkspacePopMenus list; the values are plain public fields, so changing them
 * never calls UpdateRevision.
 */
using System.Xml.Serialization;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.Customization
{
    /// <domain>Customization: AcCui.CuiWorkspaces</domain>
	[XmlType, XmlRoot(IsNullable = false)]
	public class WorkspacePopMenu : CustomizationElement
	{
        [XmlAttribute]
        public string MenuGroup;

        [XmlAttribute]
        public string PopMenuID;

        [XmlAttribute]
        internal string RevisionLabel;

        [XmlAttribute]
        public int Display;

	    internal WorkspacePopMenu() : base(null){}

	    internal WorkspacePopMenu(Workspace parent, string puid) : base(parent)
		{
            PopMenuID = puid;
            Parent.WorkspacePopMenus.Add(this);
		}

		/// <summary>
		/// A menu taken from a PopMenu starts with Display 1, while the ID-only constructor leaves
		/// Display 0 and MenuGroup null.
		/// </summary>
		public WorkspacePopMenu(Workspace parent, PopMenu popMenu) : base(parent)
		{
            PopMenuID = popMenu.ElementID;
            MenuGroup = popMenu.CustomizationSection.MenuGroupName;
            Parent.WorkspacePopMenus.Add(this);
            Display = 1;
		}
		
		public WorkspacePopMenu(Workspace parent, WorkspacePopMenu from) : base(parent)
		{
            PopMenuID = from.PopMenuID;
            MenuGroup = from.MenuGroup;
            Display = from.Display;

            Parent.WorkspacePopMenus.Add(this);
		}

        [XmlIgnore]
        public new Workspace Parent
		{
		    get {return (Workspace)base.Parent;}
		    set {base.Parent = value;}
		}

			internal override void PostProcess(ElementBase workspace)
			{
			base.PostProcess((Workspace)workspace);
			}

		internal override string GetUIDPrefix()
		{
			return "WSP" + UserPrefix();
		}
	}
}
