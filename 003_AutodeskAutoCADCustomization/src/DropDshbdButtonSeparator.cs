/*
 * Label that stands in a dashboard panel for one toolbar item, exposed as a DshbdToolPanelItem so
 * drops on it find that item.
 */
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Summary description for DropDshbdButtonSeparator.
	/// </summary>
	internal class DropDshbdButtonSeparator : Label, DshbdToolPanelItem
	{
		ToolbarItemBase m_tbItem;

		public ToolbarItemBase ToolbarItem
		{
			get { return m_tbItem; }
		}

		public DropDshbdButtonSeparator(ToolbarItemBase tbItem)
		{
			m_tbItem = tbItem;
		}

	}
}
