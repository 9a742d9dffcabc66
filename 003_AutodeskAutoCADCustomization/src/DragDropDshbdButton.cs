/*
 * Dashboard button that stands for one toolbar item and passes its drag-and-drop and mouse
 * handling to DragDropPanelHelper, which keeps the shared drag-source state. A left press draws a
 * highlight border and records the press point. Moving far enough from that point makes the helper
 * start a drag. Releasing the left button asks the parent panel form to select this item. While
 * the helper marks the button as the drag source, OnPaint draws the highlight border again so it
 * survives repaints.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using MyAutoCAD;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Summary description for DragDropDshbdButton.
	/// </summary>
	internal class DragDropDshbdButton : Button, DshbdToolPanelItem, DragSourceItem
	{

		ToolbarItemBase m_tbItem;
		Boolean         m_bIsDragSource;

		public ToolbarItemBase ToolbarItem
		{
			get { return m_tbItem; }
		}

		public DragDropDshbdButton(ToolbarItemBase tbItem)
		{
			m_tbItem = tbItem;
		}

		private Point mPreviousMousePoint = Point.Empty;

		protected override void OnDragEnter(DragEventArgs drgevent)
		{			
			// Every effect is accepted on entry; DragDropPanelHelper.OnDragOver then narrows it to
			// Move, Copy or None as the pointer moves.
			drgevent.Effect = DragDropEffects.All;
			base.OnDragEnter (drgevent);
		}

		protected override void OnDragLeave(EventArgs e)
		{			
			Refresh();			

			base.OnDragLeave (e);
		}

		protected override void OnDragDrop(DragEventArgs drgevent)
		{
			base.OnDragDrop (drgevent);

			DragDropPanelHelper.OnDragDrop(this,drgevent);			
		}

		protected override void OnDragOver(DragEventArgs e)
		{			
			DragDropPanelHelper.OnDragOver(this,e);
			base.OnDragOver (e);
		}

		protected override void OnMouseDown(MouseEventArgs mevent)
		{			
			base.OnMouseDown (mevent);

			if (mevent.Button == MouseButtons.Left)
            {
				Parent.Refresh();

				DragDropPanelHelper.DrawSourceToolbarButtonBorder(this);

				// This press point is the anchor that DragDropPanelHelper.OnMouseMove measures
				// movement from; OnMouseUp resets it to Point.Empty.
				mPreviousMousePoint = new Point(mevent.X, mevent.Y);

				Update();
			}
		}

		protected override void OnMouseMove(MouseEventArgs mevent)
		{
			base.OnMouseMove (mevent);

			DragDropPanelHelper.OnMouseMove(this, mevent, ref mPreviousMousePoint);
		}

		protected override void OnMouseUp(MouseEventArgs mevent)
		{
			mPreviousMousePoint = Point.Empty;

			base.OnMouseUp (mevent);

			if (mevent.Button == MouseButtons.Left)
			{
				//Select
                DshbdPanelForm dshParent = Parent as DshbdPanelForm;
				dshParent.SelectButton(this, m_tbItem, true);
			}
		}

		public Boolean IsDragSource
		{
			get { return m_bIsDragSource;}
			set	{ 
				// Repaints only on a real change, so OnPaint adds or drops the highlight border.
				if (m_bIsDragSource != value)
				{
					m_bIsDragSource = value;        
					Refresh();
				}
			}
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint (e);

			if ( m_bIsDragSource)
			{
				Rectangle rect = new Rectangle(Point.Empty,this.Size);

				using (Pen pen = new Pen(SystemColors.Highlight,4))
					e.Graphics.DrawRectangle(pen, rect);
			}
		}
	}
}
