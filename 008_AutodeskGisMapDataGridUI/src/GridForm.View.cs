using System;
using System.Collections;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using OSGeo.FDO.Schema;

namespace Autodesk.Gis.Map.DataGrid.UI
{
    /// <summary>
    /// The grid form's set-up: the data tree in the top tool strip, the columns of a data view and its
    /// events, the export of the selected rows.
    /// </summary>
    internal partial class GridForm
    {
        public GridForm()
        {
            m_pCultureInfo = CultureInfo.CurrentUICulture;
            InitializeComponent();
            // The designer holds a plain combo box where the data tree stands.
            toolStripComboBoxData = new DataViewComboBoxTreeStrip();
            toolStripComboBoxData.Name = toolStripComboBox.Name;
            // It takes the designer's width, the go-to-row box room for a number (a tool strip under Mono sizes a hosted control by its preferred size, which
            // its minimum size holds).
            toolStripComboBoxData.Size = toolStripComboBox.Size;
            toolStripComboBoxData.Control.MinimumSize = new System.Drawing.Size(toolStripComboBox.Width, 0);
            toolStripTextBoxRow.Control.MinimumSize = new System.Drawing.Size(50, 0);
            // The tree is not scaled to the strip's font as it joins the strip (Mono's host would keep the slot's size, the tree
            // lying over Zoom to).
            ((ContainerControl)toolStripComboBoxData.Control).AutoScaleMode = AutoScaleMode.None;
            int index = toolStripTop.Items.IndexOf(toolStripComboBox);
            toolStripTop.Items.Remove(toolStripComboBox);
            toolStripTop.Items.Insert(index, toolStripComboBoxData);
            // Mono keeps the bounds a strip had while its palette was hidden: the strips are laid out again as it shows.
            VisibleChanged += delegate { toolStripTop.PerformLayout(); toolStripBottom.PerformLayout(); };
            toolStripComboBoxData.DropDown += toolStripComboBoxData_DropDown;
            toolStripComboBoxData.DropDownClosed += toolStripComboBoxData_DropDownClosed;
            rightClickTooltips = new Hashtable();
            statusBarStatusState = new Hashtable();
            rightClickToolTipPane = new Autodesk.AutoCAD.Windows.Pane { Visible = false };
            Autodesk.AutoCAD.ApplicationServices.Application.StatusBar.Panes.Add(rightClickToolTipPane);
            HelpRequested += GridForm_HelpRequested;
            RegisterIdle(this);
        }

        public Autodesk.AutoCAD.Windows.PaletteSet PaletteSet
        {
            set { m_ps = value; }
        }

        /// <summary>
        /// Shows a data view: the old one is let go, the columns are the view's properties (the find
        /// list names them after "all columns"), and the rows are the view's.
        /// </summary>
        private void SetDataView(IDataView value)
        {
            if (m_rDataView == value)
                return;
            using (new SuspendGridSelectionChangedEvent(dataGridView, this))
            using (new SuspendGridCellValueNeeded(dataGridView, this))
            {
                if (null != m_rDataView)
                {
                    Hook(m_rDataView, false);
                    IDisposable old = m_rDataView as IDisposable;
                    m_rDataView = null;
                    if (null != old)
                        old.Dispose();
                }
                m_rDataView = value;
                dataGridView.Rows.Clear();
                dataGridView.Columns.Clear();
                m_pSortedColumn = null;
                m_bSortByStatus = false;
                m_sortOrder = SortOrder.None;
                toolStripComboBoxFind.Items.Clear();
                if (null != value)
                {
                    toolStripComboBoxFind.Items.Add(GetResString("StringFilterAllColumns"));
                    foreach (DataPropertyDefinition property in value.Properties)
                    {
                        dataGridView.Columns.Add(new DataGridViewTextBoxColumn { Name = property.Name, HeaderText = property.Name, SortMode = DataGridViewColumnSortMode.Programmatic });
                        toolStripComboBoxFind.Items.Add(property.Name);
                    }
                    Hook(value, true);
                }
            }
            ResetRows();
            SetFilterButtonState(null != value && value.IsPropertyFilterSet ? FilterState.kApplied : FilterState.kInactive);
            RefreshComboboxSelection();
            SetMenuStripVisibility();
        }

        private void Hook(IDataView view, bool on)
        {
            if (on)
            {
                view.RowAdded += DataView_OnRowAdded;
                view.RowRemoved += DataView_OnRowRemoved;
                view.RowChanged += DataView_OnRowChanged;
                view.RefreshNeeded += DataView_OnRefreshNeeded;
                view.ReloadNeeded += DataView_OnReloadNeeded;
                view.Destroyed += DataView_OnDestroyed;
                view.VisibleNameChanged += DataView_OnVisibleNameChanged;
                view.SelectionChanged += DataView_OnSelectionChanged;
            }
            else
            {
                view.RowAdded -= DataView_OnRowAdded;
                view.RowRemoved -= DataView_OnRowRemoved;
                view.RowChanged -= DataView_OnRowChanged;
                view.RefreshNeeded -= DataView_OnRefreshNeeded;
                view.ReloadNeeded -= DataView_OnReloadNeeded;
                view.Destroyed -= DataView_OnDestroyed;
                view.VisibleNameChanged -= DataView_OnVisibleNameChanged;
                view.SelectionChanged -= DataView_OnSelectionChanged;
            }
        }

        /// <summary>Writes the selected rows (all columns, with a header line) to a CSV file the user names.</summary>
        private void ExportSelectionToCsv()
        {
            if (null == DataView)
                return;
            var dialog = new Autodesk.AutoCAD.Windows.SaveFileDialog(GetResString("StringExportTitle"), DataView.VisibleName, "csv", "MapDataGridExport",
                Autodesk.AutoCAD.Windows.SaveFileDialog.SaveFileDialogFlags.PromptOverwrite);
            if (dialog.ShowModal() != true)
                return;
            string[] names = dataGridView.Columns.Cast<DataGridViewColumn>().Select(c => c.Name).ToArray();
            using (var writer = new StreamWriter(dialog.Filename))
            {
                writer.WriteLine(string.Join(",", names.Select(Csv)));
                foreach (int row in GetSelectedIndexes())
                    writer.WriteLine(string.Join(",", names.Select(n => Csv(Convert.ToString(DataView.GetPropertyValue(row, n), CultureInfo.CurrentCulture)))));
            }
        }

        /// <summary>A CSV field: quoted when it holds a comma, a quote or a line break.</summary>
        private static string Csv(string text)
        {
            if (text.IndexOfAny(new[] { ',', '"', '\n', '\r' }) < 0)
                return text;
            return "\"" + text.Replace("\"", "\"\"") + "\"";
        }

        /// <summary>The designer's validation handler: a typed value is checked when CellValuePushed writes it.</summary>
        private void dataGridView_CellValidation(object sender, DataGridViewCellValidatingEventArgs e)
        {
        }
    }
}
