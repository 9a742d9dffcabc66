using System;
using System.Windows.Forms;

namespace Autodesk.Gis.Map.DataGrid.UI
{
    /// <summary>The grid's messages and strings.</summary>
    internal static class GridUtil
    {
        public static string GetGridResString(string id)
        {
            return GridApp.GetGridResString(id);
        }

        /// <summary>Puts a message on the command line, as the add-on's error stack shows it.</summary>
        public static void PushErrorStack(string message)
        {
            Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("\n" + message);
        }
    }

    /// <summary>
    /// The progress of a long grid operation: the CAD program's progress meter and its cancel button,
    /// which the CAD stand-in has not; nothing cancels an operation.
    /// </summary>
    internal class GridProgressIndicator : IDisposable
    {
        private bool m_bStarted;
        private bool m_bCanceled;

        public bool ShowCancel { get; set; }

        public void Start(string title, string message, int delaySeconds)
        {
            m_bStarted = true;
            m_bCanceled = false;
        }

        public bool IsCanceled()
        {
            return m_bStarted && ShowCancel && m_bCanceled;
        }

        public void End()
        {
            m_bStarted = false;
        }

        public void Dispose()
        {
            End();
        }
    }

    /// <summary>The grid in virtual mode: its cells are asked of the data view.</summary>
    public class DataGridViewEx : DataGridView
    {
        public DataGridViewEx()
        {
            VirtualMode = true;
            DoubleBuffered = true;
        }

        /// <summary>A mouse button pressed on the top-left header cell.</summary>
        public event DataGridViewCellMouseEventHandler TopLeftHeaderCellMouseDown;

        protected override void OnCellMouseDown(DataGridViewCellMouseEventArgs e)
        {
            if (e.RowIndex == -1 && e.ColumnIndex == -1 && TopLeftHeaderCellMouseDown != null)
                TopLeftHeaderCellMouseDown(this, e);
            base.OnCellMouseDown(e);
        }

        /// <summary>A right button press leaves the current cell and the selection as they are (Mono's grid moves them to
        /// the row pressed, and the row menu's Select then unselected it).</summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Right)
                base.OnMouseDown(e);
        }

        /// <summary>Selects every cell, and every row where the row headers select rows (Mono's grid selects only the
        /// cells, and the rows read as not selected).</summary>
        public new void SelectAll()
        {
            base.SelectAll();
            if (SelectionMode == DataGridViewSelectionMode.RowHeaderSelect)
                foreach (DataGridViewRow row in Rows)
                    row.Selected = true;
        }

        /// <summary>
        /// The menu the pointer asks for (WM_CONTEXTMENU, at a point on the screen) is the one the cell's
        /// CellContextMenuStripNeeded hands out, else its row's RowContextMenuStripNeeded: Mono's grid raises neither.
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            if (m.Msg == 0x7B)
            {
                System.Drawing.Point at = PointToClient(new System.Drawing.Point((short)(long)m.LParam, (short)((long)m.LParam >> 16)));
                HitTestInfo hit = HitTest(at.X, at.Y);
                var cell = new DataGridViewCellContextMenuStripNeededEventArgs(hit.ColumnIndex, hit.RowIndex);
                if (hit.Type != DataGridViewHitTestType.None && hit.Type <= DataGridViewHitTestType.TopLeftHeader)
                    OnCellContextMenuStripNeeded(cell);
                var row = new DataGridViewRowContextMenuStripNeededEventArgs(hit.RowIndex) { ContextMenuStrip = cell.ContextMenuStrip };
                if (row.ContextMenuStrip == null && hit.RowIndex >= 0)
                    OnRowContextMenuStripNeeded(row);
                if (row.ContextMenuStrip != null)
                {
                    row.ContextMenuStrip.Show(this, at);
                    return;
                }
            }
            base.WndProc(ref m);
        }
    }

    /// <summary>The wait cursor while the object lives; the cursor before it comes back on Dispose.</summary>
    internal class WaitCursor : IDisposable
    {
        private readonly Cursor m_previous = Cursor.Current;

        public WaitCursor()
        {
            Cursor.Current = Cursors.WaitCursor;
        }

        public void Dispose()
        {
            Cursor.Current = m_previous;
        }
    }
}

namespace Autodesk.Gis.Map.DataGrid.UI.GridView { }
namespace Autodesk.Gis.Map.DataGrid.UI.GridControl { }
namespace Autodesk.Gis.Map.DataGrid.UI.Filtering { }
namespace Autodesk.Gis.Map.DataGrid.UI.Properties { }
namespace Autodesk.Gis.Map.Constants { }
namespace Autodesk.Gis.Map.Release { }
namespace Autodesk.Gis.Map.Utilities.MapArray { }
