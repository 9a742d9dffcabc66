/*
 * Read-only customization section that carries only a menu group name and returns null for every
 * macro, pop menu and toolbar lookup.
 */
namespace Autodesk.AutoCAD.Customization
{
	public class DummyCustomizationSection : CustomizationSection
	{
		string m_menuGroupName;

		public DummyCustomizationSection(string menuGroupName)
		{
			m_menuGroupName = menuGroupName;
		}
		public bool ReadOnly
		{
			get
			{
				return true;
			}
		}

		public override string MenuGroupName
		{
			get { return m_menuGroupName; }
		}
		
		public override MenuMacro getMenuMacro(string macroUid)
		{
			return null;
		}

		public override PopMenu getPopMenu(string uid)
		{
			return null;
		}

		public override Toolbar getToolbar(string uid)
		{
			return null;
		}
	}
}
