/*
 * Base class for ribbon tree nodes that hold child ribbon items. It reorders a backing collection
 * through that collection's MoveItems, then rearranges the existing child nodes to match. It also
 * moves items between ribbon rows on drag and builds editor ribbon elements from live ribbon
 * controls looked up by id.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using System.Windows.Threading;
using System.Drawing;

namespace Autodesk.AutoCAD.Customization
{
	internal class CUIRibbonContainerTreeNode : CUIContainerTreeNode {
		protected CUIRibbonContainerTreeNode(CustomizationSection cuiFile, Object tag,
					NodeTypes nodeType, TreeNodeImageIndex imageIndex, string labelOrResourceId,
					bool isResourceId)
			: base(cuiFile, tag, nodeType, imageIndex, labelOrResourceId, isResourceId) {
		}

		protected RibbonRoot Ribbon { get { return this.CUIFile.MenuGroup.RibbonRoot; } }
		internal RibbonItem Item { get { return this.Tag as RibbonItem; } }

		/// <summary>
		/// Moves the dragged items in the backing collection, then reorders the child nodes;
		/// nothing moves when the insertion target is one of the moved items. Container types other
		/// than the three handled return null without changes. A null insertion target reaches
		/// MoveItems as null.
		/// </summary>
		protected System.Windows.Forms.TreeNodeCollection ReOrderingNodes(System.Collections.CollectionBase container,
			System.Collections.ArrayList movedItems,
			System.Windows.Forms.TreeNode insertionNode, bool insertAfter) {
			System.Windows.Forms.TreeNode insertionNodeParent = getInsertionNode(insertionNode, insertAfter);
			if (insertionNodeParent == null || !movedItems.Contains(insertionNodeParent.Tag)) {
				if (container is MenuGroupItemsCollection) {
					MenuGroupItemsCollection mc = container as MenuGroupItemsCollection;
					mc.MoveItems(insertionNodeParent == null ? null : insertionNodeParent.Tag, movedItems);
				} else if (container is RibbonItemCollection) {
					RibbonItemCollection ric = container as RibbonItemCollection;
					ric.MoveItems(insertionNodeParent == null ? null : insertionNodeParent.Tag, movedItems);
				} else if (container is CustomizationCollection) {
					CustomizationCollection ric = container as CustomizationCollection;
					ric.MoveItems(insertionNodeParent == null ? null : insertionNodeParent.Tag, movedItems);
				} else
					return null;
				ReOrderNodes(container);
			}
			return Nodes;
		}
		/// <summary>
		/// Split buttons and panel sources are rebuilt from scratch. Other nodes keep their
		/// existing node objects and are re-added in the container's order, matched by reference to
		/// their Tag.
		/// </summary>
		protected void ReOrderNodes(System.Collections.CollectionBase container) {
			// In most cases collection contains items moved from one row or container into another, or into the same row
			// Rebuilding all nodes
			if (this is CUIRibbonSplitButtonNode || this is CUIRibbonPanelSourceNode) {
				rePopulateChildNodes();
				return;
			}
			// Getting array list of the nodes
			System.Collections.ArrayList oldNodes = new System.Collections.ArrayList();
			oldNodes.AddRange(this.Nodes);
			// Rebuild nodes in proper order
			this.Nodes.Clear();
			System.Collections.ArrayList newNodes = new System.Collections.ArrayList();
			// Example: container [B, A] with nodes [A, B] yields nodes [B, A]. A node whose tag is
			// no longer in the container is dropped, and an item with no node gets none.
			foreach (object ribbonItem in container) {
				foreach (System.Windows.Forms.TreeNode n in oldNodes) {
					if (n.Tag != null && n.Tag == ribbonItem) {
						newNodes.Add(n);
						break;
					}
				}
			}
			Nodes.AddRange((System.Windows.Forms.TreeNode[])newNodes.ToArray(typeof(System.Windows.Forms.TreeNode)));
			oldNodes.Clear();
			newNodes.Clear();
		}

		#region "Drag and drop"
		/// <summary>
		/// Moves the items of the dragged nodes from the first node's parent row into this node's
		/// row; if either is not a RibbonRow, nothing changes. All dragged nodes are taken to share
		/// the first node's parent row, and nodeOver is not read.
		/// </summary>
		public void moveTreeNodes(CUITreeNode nodeOver, System.Windows.Forms.TreeNode insertionNode, System.Collections.ArrayList treenodes) {
			CUIRibbonContainerTreeNode container = this;
			CUITreeNode sampleNode = treenodes[0] as CUITreeNode;
			RibbonRow rowSource = sampleNode.Parent.Tag as RibbonRow;
			if (rowSource == null)
				return;
			RibbonRow rowDest = container.Tag as RibbonRow;
			if (rowDest == null)
				return;
			// The insertion node's position in the tree is used as the item index in the row.
			int insertIndex = insertionNode != null ? insertionNode.Index : rowDest.Items.Count;
			foreach (System.Windows.Forms.TreeNode treenodeCUIT in treenodes) {
				RibbonItem item = treenodeCUIT.Tag as RibbonItem;
				if (item != null) {
					// Each item goes in after the previous one, so a multi-node move keeps its
					// order. With no insertion node, items are appended.
					rowDest.Items.Insert(insertIndex++, item);
					rowSource.Items.Remove(item);
				}
			}
			// Only the destination row is marked modified.
			rowDest.SetIsModified();
		}
		#endregion

		#region "Converters"
		/// <summary>
		/// Only Standard size with text shown gives SmallWithText. Every other combination, such as
		/// a large item with text, gives SmallWithoutText.
		/// </summary>
		private static RibbonButtonStyle ConvertRibbonButtonStyle(bool bShowText, Autodesk.Windows.RibbonItemSize size) {
			RibbonButtonStyle style = RibbonButtonStyle.SmallWithoutText;
			if (bShowText && size == Autodesk.Windows.RibbonItemSize.Standard)
				style = RibbonButtonStyle.SmallWithText;
			else if (!bShowText && size == Autodesk.Windows.RibbonItemSize.Standard)
				style = RibbonButtonStyle.SmallWithoutText;
			return style;
		}
		/// <summary>
		/// Maps each of the four display modes to the editor value of the same name; any other
		/// value falls back to Window.
		/// </summary>
		public static GalleryDisplayMode ConvertGalleryDisplayMode(Autodesk.Windows.GalleryDisplayMode mode) {
			GalleryDisplayMode dispMode = GalleryDisplayMode.Window;
			switch (mode) {
				case Autodesk.Windows.GalleryDisplayMode.Window: dispMode = GalleryDisplayMode.Window; break;
				case Autodesk.Windows.GalleryDisplayMode.ComboBox: dispMode = GalleryDisplayMode.ComboBox; break;
				case Autodesk.Windows.GalleryDisplayMode.LargeButton: dispMode = GalleryDisplayMode.LargeButton; break;
				case Autodesk.Windows.GalleryDisplayMode.StandardButton: dispMode = GalleryDisplayMode.StandardButton; break;
				default:
					dispMode = GalleryDisplayMode.Window; break;
			}
			return dispMode;
		}
		/// <summary>
		/// Returns null when no live control has the id. Otherwise the checks run in order and the
		/// first match decides: toggle button, data-bound drop-down, plain button, then gallery.
		/// Anything else becomes a generic RibbonControl, and each new element is created under
		/// parent.
		/// </summary>
		internal static RibbonItem GetRibbonControl(CustomizationElement parent, string id) {
			Autodesk.Windows.RibbonItem rbc = AutoCAD.Internal.Windows.RibbonContent.GetRibbonControl(id);
			if (rbc == null)
				return null;
			RibbonItem btn = null;
			if (rbc is Autodesk.Windows.RibbonToggleButton) {
				Autodesk.Windows.RibbonToggleButton rcb = rbc as Autodesk.Windows.RibbonToggleButton;
				RibbonToggleButton rtb = new RibbonToggleButton(parent);
				rtb.ButtonStyle = ConvertRibbonButtonStyle(rcb.ShowText, rcb.Size);
				btn = rtb;
			} else if (rbc is Autodesk.AutoCAD.Ribbon.RibbonDataBoundDropDown) {
				Autodesk.AutoCAD.Ribbon.RibbonDataBoundDropDown wpddi = rbc as Autodesk.AutoCAD.Ribbon.RibbonDataBoundDropDown;
				RibbonDataBoundDropDown ddl = new RibbonDataBoundDropDown(parent);
				ddl.ButtonStyle = ConvertRibbonButtonStyle(wpddi.ShowText, wpddi.Size);
				btn = ddl;
			} else if (!(rbc is Autodesk.AutoCAD.Ribbon.RibbonCommandButton) && rbc is Autodesk.Windows.RibbonButton) {
				Autodesk.Windows.RibbonButton rcb = rbc as Autodesk.Windows.RibbonButton;
				RibbonButton rtb = new RibbonButton(parent);
				rtb.ButtonStyle = ConvertRibbonButtonStyle(rcb.ShowText, rcb.Size);
				btn = rtb;
			} else if (rbc is Autodesk.Windows.RibbonGallery) {
				Autodesk.Windows.RibbonGallery g = rbc as Autodesk.Windows.RibbonGallery;
				RibbonGalleryControl gal = new RibbonGalleryControl(parent);
				gal.DisplayMode = ConvertGalleryDisplayMode(g.DisplayMode);
				btn = gal;
			} else
				btn = new RibbonControl(parent);
			return btn;
		}
		#endregion
	}
}
