/*
 * Reads the properties of a connection-point block reference through ConnectionPointReferenceUtil
 * into a name/value grid, and on an OK close reads them again and overlays the grid's values
 * before saving.
 */
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Interop.ConnectionPoint
{
    /// <summary>
    /// Dialog of the Edit keyword: lists the connector's data fields, hidden ones left out, and
    /// writes the changed values back when closed with OK. A connector from an external reference
    /// is shown read-only.
    /// </summary>
    public class AttributeEditor : Form
    {
        private readonly ConnectionPointReferenceUtil m_util;
        private readonly bool m_readOnly;
        private readonly DataGridView m_grid = new DataGridView();

        public AttributeEditor(BlockReference blkRef, bool isFromXRef)
        {
            m_util = new ConnectionPointReferenceUtil(blkRef);
            m_readOnly = isFromXRef;

            Text = m_util.Name;
            m_grid.Dock = DockStyle.Fill;
            m_grid.AllowUserToAddRows = false;
            m_grid.Columns.Add("Name", LocalResources.IDS_ABC_GRID_COL_NAME);
            m_grid.Columns.Add("Value", LocalResources.IDS_ABC_GRID_COL_VALUE);
            m_grid.Columns[0].ReadOnly = true;
            // Only the value column can be edited, and only for a connector that is not from an
            // external reference.
            m_grid.Columns[1].ReadOnly = isFromXRef;
            StringCollection hidden = ConnectorUtils.GetHiddenProperties();
            foreach (KeyValuePair<string, string> pair in m_util.GetProperties())
            {
                if (!hidden.Contains(pair.Key))
                    m_grid.Rows.Add(pair.Key, pair.Value);
            }

            // DialogResult OK makes this button close the form with that result, which
            // OnFormClosed checks before writing anything.
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            Controls.Add(m_grid);
            Controls.Add(ok);
            AcceptButton = ok;
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            if (DialogResult == DialogResult.OK && !m_readOnly)
            {
                // EndEdit commits a cell still being edited; without it the last typed value would
                // be lost.
                m_grid.EndEdit();
                // Reading the properties afresh keeps the hidden ones, which have no grid row, at
                // their stored values; a null cell is saved as an empty string.
                Dictionary<string, string> props = m_util.GetProperties();
                foreach (DataGridViewRow row in m_grid.Rows)
                    props[(string)row.Cells[0].Value] = (string)row.Cells[1].Value ?? string.Empty;
                m_util.SetProperties(props);
            }
            base.OnFormClosed(e);
        }
    }
}
