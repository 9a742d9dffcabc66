/*
 * Holds the rectangle of one row of panel controls, the row's controls in the order they were
 * added, and a right-to-left flag fixed at construction. DrawInsertionMarker uses Rect for the
 * marker's top and height.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Summary description for ToolPanelRow.
	/// </summary>
	internal class ToolPanelRow
	{
		private Rectangle m_rect;
		private ArrayList m_rowControls = new ArrayList();
		private Boolean m_bRightToLeft;

		public ToolPanelRow(Boolean bRightToLeft)
		{
			m_bRightToLeft = bRightToLeft;
		}

		internal Rectangle Rect
		{
			get { return m_rect;}
			set { m_rect = value;}
		}

		internal Boolean RightToLeft
		{
			get { return m_bRightToLeft;}
		}

		internal void AddControl(Control c)
		{
			m_rowControls.Add(c);
		}

		internal Int32 ControlCount()
		{
			return m_rowControls.Count;
		}

		internal Control GetControl(Int32 index)
		{
			return (m_rowControls[index]) as Control;
		}

	}
}
