/*
 * Control holding a tool panel rather than an item; OnDragDrop treats a drop on it as an insert
 * into that panel with no reference item.
 */
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Summary description for DropDshbdToolPanelEndBreak.
	/// </summary>
	internal class DropDshbdToolPanelEndBreak : Control
	{
		ToolPanel m_ToolPanel;

		public ToolPanel ToolPanel
		{
			get { return m_ToolPanel; }
		}

		public DropDshbdToolPanelEndBreak(ToolPanel tp)
		{
			m_ToolPanel = tp;
		}

	}
}
