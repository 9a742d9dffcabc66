/*
 * Static drag-and-drop logic shared by the dashboard panel controls. The static SourceDragButton
 * records the control whose drag OnMouseMove started, so OnDragOver and OnDragDrop treat that drag
 * as a move inside the panel rather than a copy from outside. OnDragOver picks the effect and
 * places the parent form's insertion marker on the left or right edge of the hovered control.
 * OnDragDrop uses the same half-width test to choose where to insert, then moves, inserts or
 * clones items and refreshes the tree view and preview. A drag that ends outside the parent form
 * removes the item from its tool panel.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Summary description for DragDropPanelHelper.
	/// </summary>
	internal class DragDropPanelHelper
	{
		public static Control SourceDragButton;
		/// <summary>
		/// Reset before each DoDragDrop and set by QueryContinueDrag if Escape is pressed; read
		/// afterwards to tell a cancelled drag from a drop outside the form.
		/// </summary>
		static bool ESCKeyPressed;

		static public void ClearDragSource()
		{
			if (SourceDragButton == null)
				return;
			
			// The control is unmarked before it is forgotten, so its IsDragSource setter repaints
			// the highlight border away.
			if (SourceDragButton is DragSourceItem)
				((DragSourceItem)SourceDragButton).IsDragSource = false;

			SourceDragButton = null;
		}

		static public void SetDragSource(Control c)
		{
			if (c == null)
				return;

			SourceDragButton = c;

			if (c is DragSourceItem)
				((DragSourceItem)c).IsDragSource = true;
		}

		static public void DrawSourceToolbarButtonBorder(Control c)
		{
			if (c != null)
			{
				// Draws straight onto the control's surface rather than in OnPaint, so the border
				// lasts only until the next repaint.
				Graphics g = c.CreateGraphics();

				Rectangle rect = new Rectangle(Point.Empty,c.Size);

				using (Pen pen = new Pen(SystemColors.Highlight,4))
					g.DrawRectangle(pen, rect);
				g.Dispose();
			}
		}

		static public void DrawInsertionMarker(
			Control         c,
			Point           mousePt)
		{
			DshbdPanelForm dshbdParent = c.Parent as DshbdPanelForm;

			if (dshbdParent == null)
				return;

			ToolPanelRow row = dshbdParent.FindRowByControl(c);

			if (row == null)
				return;

			// The left half of the control puts the marker on its left edge, otherwise on its
			// right edge; e.g. width 32 and X 15 gives c.Left, X 16 gives c.Right. The marker
			// spans the full height of the control's row.
			if (mousePt.X < c.Size.Width/2)
			{
				dshbdParent.m_insetionMarker.Height = row.Rect.Height; 
				dshbdParent.m_insetionMarker.Location = new Point (c.Left, row.Rect.Top);

				if (!dshbdParent.m_insetionMarker.Visible)
					dshbdParent.m_insetionMarker.Visible = true;   
			}
			else
			{
				dshbdParent.m_insetionMarker.Height = row.Rect.Height;
				dshbdParent.m_insetionMarker.Location = new Point (c.Right, row.Rect.Top);

				if (!dshbdParent.m_insetionMarker.Visible)
					dshbdParent.m_insetionMarker.Visible = true;   
			}
		}

		static public void OnMouseMove(
			Control     c,
			MouseEventArgs   mevent,
			ref Point        lastMousePoint)
		{	
			Point mousePoint = new Point(mevent.X, mevent.Y);

			// A 2x2 box at the press point: a move that leaves it starts the drag, e.g. press at
			// (10,10) covers X and Y 10 to 11, so a move to (12,10) starts one.
			Rectangle r = new Rectangle(lastMousePoint, new Size(2,2)); // width and height of a drag rectangle

			Boolean bLeftMB = (mevent.Button & MouseButtons.Left) == MouseButtons.Left;

			if ( bLeftMB == true )
			{
				DrawSourceToolbarButtonBorder(c);

				if ( !r.Contains(mousePoint) )
				{
					DshbdPanelForm dlg = c.Parent as DshbdPanelForm;

					Cursor current = Cursor.Current;

					// Remember the control being dragged.
					SetDragSource(c);

					// Create the data object to drag.
					DataObject data = new DataObject();

					ESCKeyPressed = false;

					// The handler is attached only around DoDragDrop, which does not return until
					// the drop or cancel, and is detached right after.
					c.QueryContinueDrag += new QueryContinueDragEventHandler(QueryContinueDrag);

					// Start the drag-and-drop operation.
					DragDropEffects effect = c.DoDragDrop(data, DragDropEffects.Move);					

					c.QueryContinueDrag -= new QueryContinueDragEventHandler(QueryContinueDrag);

					/// - AutoCAD doesn't trigger Dragover on the End of the current form containor so we have to test 
					/// if the mouse pointer goes out the parent form for an end stage move of a drag source item.
					if (effect == (int)DragDropEffects.None)
					{
						// The form's Location and Size are tested against the pointer's screen
						// position from Control.MousePosition.
						r = new Rectangle(dlg.Location,dlg.Size);
						
						if (!r.Contains(Control.MousePosition))
						{
							// A drag cancelled with Escape also ends with no effect; only one that
							// was not cancelled removes the item.
							if (! ESCKeyPressed)
							{
								ToolbarItemBase selected = dlg.Selected;

								// Remove the item from the panel.
								Panel panel = dlg.Panel;
								DshbdToolPanelItem source = c as DshbdToolPanelItem;

								// Finds whether the item sits in the upper or lower tool panel of
								// the form's panel so it is removed from the right collection.
								ToolPanel toolPanel = DragDropPanelHelper.FindToolPanelByItem(panel, source.ToolbarItem);
								
								toolPanel.ToolbarItems.Remove(source.ToolbarItem);

								// Update the treeview nodes.
								MultiSelectTreeview tv = MainForm.mainTab.TreeViewControl.TreeView;

								if (tv != null)
								{
									// Refresh the tree view
									CUITreeNode tn = tv.FindTreeNodeTag(dlg.Panel) as CUITreeNode;

									if (tn != null)
										tn.rePopulateChildNodes();
								}
								
								// Remove the preview button.
								dlg.UpdatePreview(selected);
							}
						}
					}					

					// Clearing the anchor and the drag source ends this drag's state whatever the
					// outcome.
					lastMousePoint = Point.Empty; // Put the mouse away

					ClearDragSource();
				}
			}
		}

		static private void QueryContinueDrag(Object sender,QueryContinueDragEventArgs e)
		{
			if (e.EscapePressed)
			{
				// can't do this with DragLeave
				// because it also runs when
				// the mouse is over another
				// control, but inside the
				// form
				ESCKeyPressed = true;
			}
		}

		static public void OnDragOver(Control c, DragEventArgs e)
		{			
			// The effect starts as None, becomes Move when a panel control is being dragged, and
			// becomes Copy when a CommandList or a tree-node drag of one of the listed node types
			// is present; the later check overrides the earlier one.
			e.Effect = DragDropEffects.None;

			// Out component item dragover coood drop
			if (SourceDragButton != null)
				e.Effect = DragDropEffects.Move; 

			Object data = e.Data.GetData(typeof(CommandList));

			if (data != null)
				e.Effect = DragDropEffects.Copy;			
			else
			{
				data = e.Data.GetData(typeof(MultiSelectTreeview.DragDropNodes));

				if (data != null)
				{
					// Check for CuiElements (ToolbarButton, ToolbarControl, PopupButton) which inherit from CUIPanelItemNode.
					Type[] nodeTypes = 
						{typeof(CUIPanelItemNode), typeof(CUIPanelFlyoutNode), typeof(CUIPanelItemSeparatorNode),
							typeof(CUIPanelControlNode)};

					MultiSelectTreeview.DragDropNodes dragDropNodes = 
						(MultiSelectTreeview.DragDropNodes)data;

					// Array.IndexOf compares the exact runtime type of the node the drag started
					// on, so only these four types give a Copy effect.
					if ( nodeTypes != null && 
						Array.IndexOf(nodeTypes,dragDropNodes.PointOfDrag.GetType()) >= 0)
						e.Effect = DragDropEffects.Copy;		
				}
			}

			if (e.Effect != DragDropEffects.None)
			{
				// Prevent itself of doing drag on itself
				if (c == SourceDragButton)
					return;

				// Make a drag marker.
				DrawInsertionMarker(c,c.PointToClient(new Point(e.X,e.Y)));
			}
		}
		
		static public void OnDragDrop(Control c, DragEventArgs drgevent)
		{			
			// Resolves a target tool panel and refInsertAt, the item to insert before, which stays
			// null past the last item or for an end-break control.
			DshbdPanelForm dlg = c.Parent as DshbdPanelForm;

			DshbdToolPanelItem targetItem;
			ToolPanel targetToolPanel;
			ToolbarItemBase refInsertAt = null;

			if (c is DshbdToolPanelItem)
			{
				targetItem      = c as DshbdToolPanelItem;

				Point mousePt = c.PointToClient(new Point(drgevent.X,drgevent.Y));

				targetToolPanel = DragDropPanelHelper.FindToolPanelByItem(dlg.Panel, targetItem.ToolbarItem);

				if (targetItem == null || targetToolPanel == null)
					return;

				// A drop on the left half inserts before the target item and one on the right half
				// inserts before the item after it. E.g. for target index 3 of 5, the right half
				// gives index 4. For the last item, index 4, the index reaches Count, so
				// refInsertAt stays null.
				Boolean left = mousePt.X < (c.Size.Width/2) ? true : false;

				Int32 refInsertAtIndex;

				if (left)
				{
					refInsertAtIndex = targetToolPanel.ToolbarItems.IndexOf(targetItem.ToolbarItem);
					refInsertAt = targetToolPanel.ToolbarItems[refInsertAtIndex];
				}
				else
				{
					refInsertAtIndex = targetToolPanel.ToolbarItems.IndexOf(targetItem.ToolbarItem) + 1;
					if (refInsertAtIndex < targetToolPanel.ToolbarItems.Count)
						refInsertAt = targetToolPanel.ToolbarItems[refInsertAtIndex];
				}				
			}
			else
			{
				if (c is DropDshbdToolPanelEndBreak)
				{
					DropDshbdToolPanelEndBreak br = c as DropDshbdToolPanelEndBreak;

					targetToolPanel  = br.ToolPanel;					
					refInsertAt  = null;

					if (targetToolPanel == null)
						return;
				}
				else
					return;
			}

			// The marker is hidden only once a valid target panel has been found.
			dlg.m_insetionMarker.Visible = false;

			ToolbarItemBase selected = dlg.Selected;

			Boolean refreshTreeview = false;

			ToolPanel srcToolPanel = null;
			
			// Out component item
			if (SourceDragButton != null)
			{
				DshbdToolPanelItem sourceItem = SourceDragButton as DshbdToolPanelItem;

				if (sourceItem == null) 
					return;

				// Dropping a panel control onto itself moves nothing and only selects the current
				// selection again.
				if (SourceDragButton == c)
				{
					// Select the current item (the button can be a flyout button)
					dlg.SelectButton(selected, false);
					return;
				}

				ArrayList items = new ArrayList();
				items.Add(sourceItem.ToolbarItem);
				srcToolPanel = DragDropPanelHelper.FindToolPanelByItem(dlg.Panel, sourceItem.ToolbarItem);

				// MoveItems takes the source and target collections, so a move within one tool
				// panel and a move between the upper and lower ones use the same call.
				targetToolPanel.CustomizationSection.MoveItems(srcToolPanel.ToolbarItems, 
					targetToolPanel.ToolbarItems,refInsertAt, items);

				// Select the new item (the button can be a flyout button)
				selected = sourceItem.ToolbarItem;
				refreshTreeview = true;
			}
			else
			{
				CommandList cmdList = drgevent.Data.GetData(typeof(CommandList)) as CommandList;

				if (cmdList != null)
				{					
					foreach (CommandListEntry entry in cmdList)
					{
						// Insert control
						if (entry.Source == CommandList.kControl)
						{
							ControlType controlType = (ControlType)Enum.Parse
								(typeof(ControlType), entry.Uid, false);

							// A control type with no entry in AcceptedControlTypeHT stops the drop
							// at that entry.
							if (dlg.AcceptedControlTypeHT[controlType] == null)
								return;

							Int32 index = targetToolPanel.ToolbarItems.IndexOf(refInsertAt);

							ToolbarControl tbControl = new ToolbarControl(controlType, targetToolPanel, index);
							selected = tbControl;						
						}
						// Insert macro button
						else
						{
							MenuMacro macro = targetToolPanel.CustomizationSection.CloneMenuMacro(entry.MenuMacro, false);

							if (macro == null)
								return;

							Int32 index = targetToolPanel.ToolbarItems.IndexOf(refInsertAt);

							ToolbarButton tbButton = new ToolbarButton(macro.ElementID, null, targetToolPanel, index);

							selected = tbButton;						
						}

						refreshTreeview = true;
					}				
				}

				MultiSelectTreeview.DragDropNodes treeNodes = 
					drgevent.Data.GetData(typeof(MultiSelectTreeview.DragDropNodes)) as MultiSelectTreeview.DragDropNodes;

				if (treeNodes != null)
				{
					// Check for CuiElements (ToolbarButton, ToolbarControl, PopupButton) which inherit from CUIPanelItemNode.
					foreach (CUITreeNode tn in treeNodes.TreeNodes)
					{				
						ToolbarItemBase tbItem = tn.Tag as ToolbarItemBase;
						ToolbarItemBase dupbtn  = null;

						// Nodes whose Tag is not a ToolbarItemBase still set refreshTreeview; the
						// last clone made becomes the selection.
						if ( tbItem != null)
							dupbtn = targetToolPanel.ToolbarItems.Clone(tbItem,refInsertAt) as ToolbarItemBase;

						if ( dupbtn != null)
							selected = dupbtn;

						refreshTreeview = true;					
					}
				}
			}

			// The node of the form's panel is repopulated, and after a move so is the source tool
			// panel's node; the preview then shows the selected item.
			if (refreshTreeview)
			{
				// Refresh the treeview
				MultiSelectTreeview tv = MainForm.mainTab.TreeViewControl.TreeView;

				if (tv != null)
				{
					// Refresh the tree view
					CUITreeNode tn = tv.FindTreeNodeTag(dlg.Panel) as CUITreeNode;

					if (tn != null)
						tn.rePopulateChildNodes();

					if (srcToolPanel != null)
					{
						// Refresh the tree view
						CUITreeNode tnSrc = tv.FindTreeNodeTag(srcToolPanel) as CUITreeNode;

						if (tnSrc != null)
							tnSrc.rePopulateChildNodes();
					}
				}

				dlg.UpdatePreview(selected);
			}
		}

		 static public ToolPanel FindToolPanelByItem(Panel p, ToolbarItemBase item)
		{
			// The upper tool panel is searched before the lower one; the result is null when an
			// argument is null or the item is in neither.
			if (p == null || item == null)
				return null;
        
			if (p.UpperToolPanel.ToolbarItems.IndexOf(item) >= 0)
				return p.UpperToolPanel;

			if (p.LowerToolPanel.ToolbarItems.IndexOf(item) >= 0)
				return p.LowerToolPanel;			

			return null;

		}
	}
}
