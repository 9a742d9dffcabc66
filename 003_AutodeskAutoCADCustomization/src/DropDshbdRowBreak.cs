/*
 * Plain control tied to one toolbar item, exposed as a DshbdToolPanelItem so the drop helper can
 * find that item's tool panel.
 */
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Summary description for DropDshbdRowBreak.
	/// </summary>
	internal class DropDshbdRowBreak : Control, DshbdToolPanelItem
	{
		ToolbarItemBase m_tbItem;

		public ToolbarItemBase ToolbarItem
		{
			get { return m_tbItem; }
		}

		public DropDshbdRowBreak(ToolbarItemBase tbItem)
		{
			m_tbItem = tbItem;
		}

	}
}
