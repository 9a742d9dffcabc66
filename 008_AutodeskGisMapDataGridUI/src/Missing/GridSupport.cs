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
