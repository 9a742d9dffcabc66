/*
 * Replaces the standard PropertyGrid tooltips with an Autodesk.Internal.Windows.ToolTip that shows
 * the full text of the row label, the row value or the inline edit box under the mouse. The
 * constructor gets the private grid view by reflection, hooks its mouse events and caches three of
 * its private methods. It also sends a native message to the built-in tooltip for the view and for
 * the edit box. On mouse move, the view position becomes a row and a column, and the row's entry
 * supplies the text and the offset. The popup opens below the cell and closes when the mouse
 * leaves either control.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Autodesk.Gis.Map.Shared;

namespace Autodesk.Gis.Map.Survey.UI.Controls
{
    /// <summary>
    /// PropertyGrid extensions that enable the long description to be fully seen when
    /// the user selects a cell or hovers over it.
    /// </summary>
    public class PropertyGridCustomTooltip : PropertyGrid
    {
        /// <summary>
        /// A sentinel compared against FindPosition results and entry tooltip locations.
        /// activePoint starts at this value, so the first real position differs from it.
        /// </summary>
        private readonly static Point InvalidState = new Point(int.MinValue, int.MinValue);

        /// <summary>
        /// The screen point where the hover tooltip was last shown. It is used to skip showing it
        /// again at the same spot.
        /// </summary>
        private Point activePoint = InvalidState;
        /// <summary>
        /// Stays null if reflection fails. In that case no handlers are hooked and the cached
        /// methods below stay unset.
        /// </summary>
        private System.Windows.Forms.Control propertyView;        
        private Autodesk.Internal.Windows.ToolTip ucNodeToolTip;

        // Reflection methods
        private MethodInfo findPosition;
        /// <summary>
        /// These are set only when propertyView was found, and they are used only by
        /// propertyView_MouseMove.
        /// </summary>
        private MethodInfo getGridEntryFromRow;
        private MethodInfo getRectangle;

        public PropertyGridCustomTooltip()
        {
            ucNodeToolTip = new Autodesk.Internal.Windows.ToolTip();
            MethodInfo methodInfo = typeof(PropertyGrid).GetMethod("GetPropertyGridView", BindingFlags.NonPublic | BindingFlags.Instance);
            if (methodInfo != null)
            {
                this.propertyView = methodInfo.Invoke(this, new object[] { }) as Control;
            }

            if (this.propertyView != null)
            {
                this.propertyView.MouseMove += new MouseEventHandler(this.propertyView_MouseMove);
                this.propertyView.MouseLeave += new EventHandler(this.propertyView_MouseLeave);
                Type propertyViewType = this.propertyView.GetType();
                // Cache some frequently used function instances.
                this.findPosition = propertyViewType.GetMethod("FindPosition", BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public);
                this.getGridEntryFromRow = propertyViewType.GetMethod("GetGridEntryFromRow", BindingFlags.NonPublic | BindingFlags.Instance);
                this.getRectangle = propertyViewType.GetMethod("GetRectangle", BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public);

                // Remove standard tooltip from the property grid.
                Control tooltip = null;
                MethodInfo getToolTip = propertyViewType.GetMethod("get_ToolTip", BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.GetProperty);
                if (getToolTip != null)
                {
                    // The view's own tooltip control, whose handle receives the message in
                    // RemoveToolTip.
                    tooltip = getToolTip.Invoke(this.propertyView, new object[] { }) as Control;
                    if (tooltip != null)
                    {
                        this.RemoveToolTip(tooltip, this.propertyView);
                    }
                }

                MethodInfo getEditView = propertyViewType.GetMethod("get_Edit", BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.GetProperty);
                // The edit box is handled only when the built-in tooltip was found, because its
                // entry is sent to that same tooltip control.
                if (getEditView != null && tooltip != null)
                {
                    // Remove standard tooltip and add our methods.
                    Control editTextBox = getEditView.Invoke(this.propertyView, new object[] { }) as Control;
                    if (editTextBox != null)
                    {
                        this.RemoveToolTip(tooltip, editTextBox);
                        editTextBox.MouseLeave += new EventHandler(this.editView_MouseLeave);
                        editTextBox.MouseMove += new MouseEventHandler(this.editView_MouseMove);
                        editTextBox.MouseHover += new EventHandler(this.editView_MouseHover);
                    }
                }
            }
        }

        /// <summary>
        /// This and the next two methods are thin wrappers that invoke the cached methods on the
        /// grid view.
        /// </summary>
        private Point FindPosition(int x, int y)
        {
            return (Point)this.findPosition.Invoke(this.propertyView, new object[] { x, y });
        }

        private object GetGridEntryFromRow(int y)
        {
            return this.getGridEntryFromRow.Invoke(this.propertyView, new object[] { y });
        }

        private Rectangle GetRectangle(int x, int y)
        {
            return (Rectangle)this.getRectangle.Invoke(this.propertyView, new object[] { x, y });
        }

        /// <summary>
        /// Point.Empty is returned when the entry lacks the getter. The caller only tests for
        /// InvalidState, so Empty still counts as a usable offset.
        /// </summary>
        private Point ValueToolTipLocation(object item)
        {
            MethodInfo getValueToolTipLocation = item.GetType().GetMethod("get_ValueToolTipLocation", BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public | BindingFlags.GetProperty);
            if (getValueToolTipLocation != null)
            {
                return (Point)getValueToolTipLocation.Invoke(item, new object[] { });
            }

            return Point.Empty;
        }

        private Point GetLabelToolTipLocation(object item, int x, int y)
        {
            MethodInfo getLabelToolTipLocation = item.GetType().GetMethod("GetLabelToolTipLocation", BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public);
            if (getLabelToolTipLocation != null)
            {
                return (Point)getLabelToolTipLocation.Invoke(item, new object[] { x, y });
            }

            return Point.Empty;
        }

        /// <summary>
        /// Returns an empty string when the getter is missing or the value is null. The mouse
        /// handler treats that as nothing to show.
        /// </summary>
        private string PropertyValue(object item)
        {
            MethodInfo getPropertyValue = item.GetType().GetMethod("get_PropertyValue", BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public | BindingFlags.GetProperty);
            object propertyValue = getPropertyValue == null ? null : getPropertyValue.Invoke(item, new object[] { });
            if (propertyValue != null)
            {
                return propertyValue.ToString();
            }

            return "";
        }

        private string PropertyName(object item)
        {
            MethodInfo getPropertyName = item.GetType().GetMethod("get_PropertyName", BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public | BindingFlags.GetProperty);
            object propertyValue = getPropertyName == null ? null : getPropertyName.Invoke(item, new object[] { });
            if (propertyValue != null)
            {
                return propertyValue.ToString();
            }

            return "";
        }

        /// <summary>
        /// Fills a TOOLINFO_T that names control c by its handle and sends it to the tooltip
        /// window. Reading Handle creates c's handle if it does not exist yet. The message number
        /// depends on Marshal.SystemDefaultCharSize: one value is used for single-byte characters
        /// and another otherwise.
        /// </summary>
        private void RemoveToolTip(Control tooltip, Control c)
        {
            var tool = new NativeMethods.TOOLINFO_T();
            tool.cbSize = Marshal.SizeOf(typeof(NativeMethods.TOOLINFO_T));
            tool.uFlags |= 273;
            tool.lpszText = "";
            tool.hwnd = c.Handle;
            tool.uId = c.Handle;
            if (Marshal.SystemDefaultCharSize == 1)
            {
                NativeMethods.UnsafeNativeMethods.SendMessage(new HandleRef(tooltip, tooltip.Handle),
                                                   1075, 0, tool);
            }
            else
            {
                NativeMethods.UnsafeNativeMethods.SendMessage(new HandleRef(tooltip, tooltip.Handle),
                                                   1029, 0, tool);
            }
        }

        /// <summary>
        /// Shows the edit text just below the edit box, after converting its location from view to
        /// screen coordinates. While the tooltip is open, further calls do nothing, so it keeps the
        /// text from when it opened.
        /// </summary>
        private void ShowTooltipEdit(object sender)
        {
            var editBox = sender as TextBox;
            if (editBox != null)
            {
                if (ucNodeToolTip.IsOpen == false)
                {
                    var p = this.propertyView.PointToScreen(editBox.Location);
                    ucNodeToolTip.ContentSource = editBox.Text;
                    ucNodeToolTip.Show(p.X, p.Y + editBox.Height);                    
                }
            }
        }

        private void editView_MouseHover(object sender, EventArgs e)
        {
            this.ShowTooltipEdit(sender);
        }

        private void editView_MouseMove(object sender, MouseEventArgs e)
        {
            this.ShowTooltipEdit(sender);
        }

        private void editView_MouseLeave(object sender, EventArgs e)
        {
            ucNodeToolTip.Close();
        }

        private void propertyView_MouseLeave(object sender, EventArgs e)
        {
            ucNodeToolTip.Close();
        }

        private void propertyView_MouseMove(object sender, MouseEventArgs e)
        {
            // FindPosition returns the column in X and the row in Y. A result equal to
            // InvalidState leaves the tooltip as it is.
            Point p = e.Location;
            p = FindPosition(p.X, p.Y);
            if (p != InvalidState)
            {
                object entry = GetGridEntryFromRow(p.Y);
                if (entry == null)
                {
                    ucNodeToolTip.Close();
                    return;
                }

                // GetRectangle is called with the row first and the column second.
                Rectangle location = GetRectangle(p.Y, p.X);
                // Label items have a separate tooltip location
                Point toolTipLocation = Point.Empty;
                // Column 1 takes the label offset, measured from the mouse position relative to
                // the cell. Every other column takes the value offset.
                if (p.X != 1)
                {
                    toolTipLocation = ValueToolTipLocation(entry);
                }
                else
                {
                    toolTipLocation = GetLabelToolTipLocation(entry, e.X - location.X, e.Y - location.Y);
                }   

                if (toolTipLocation != InvalidState)
                {
                    // Column 2 shows the value and every other column shows the name. For example,
                    // a hover that maps to column 2 shows PropertyValue(entry).
                    string displayState = p.X == 2 ? PropertyValue(entry) : PropertyName(entry); 
                    if (!string.IsNullOrEmpty(displayState))
                    {
                        // The cell is shifted by the entry's offset and converted to screen
                        // coordinates. The tooltip is then placed one cell height lower.
                        location.Offset(toolTipLocation);
                        p = this.propertyView.PointToScreen(location.Location);
                        ucNodeToolTip.ContentSource = displayState;
                        p = new Point(p.X, p.Y + location.Height);                        
                        // The content is updated on every move, but Show runs again only when the
                        // tooltip is closed or its point has changed.
                        if (ucNodeToolTip.IsOpen == false || activePoint != p)
                        {
                            activePoint = p;
                            ucNodeToolTip.Show(activePoint.X, activePoint.Y);
                        }
                    }
                }
                else
                {
                    ucNodeToolTip.Close();
                }
            }
        }
    }
}
