// Stand-in for the commercial True DBGrid (C1.Win.C1TrueDBGrid): a data-bound grid on a
// Windows Forms DataGridView, with the members Express calls (binding, splits with display columns and
// heading styles, current row and column, Change when a cell is edited).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;

namespace C1.Win.C1TrueDBGrid
{
    public enum AlignHorzEnum { General = 0, Center = 2 }
    public enum AlignVertEnum { Top = 0, Center = 1 }
    public enum CellStyleFlag { AllCells = 0 }
    public enum MultiSelectEnum { None = 0, Simple = 1 }
    public enum LineStyleEnum { None = 0 }
    public enum TabActionEnum { ControlNavigation = 0, GridNavigation = 2 }

    public class Style
    {
        public AlignHorzEnum HorizontalAlignment { get; set; }
        public AlignVertEnum VerticalAlignment { get; set; }
        public Color BackColor { get; set; } = Color.Empty;

        internal DataGridViewContentAlignment Alignment
        {
            get
            {
                int h = HorizontalAlignment == AlignHorzEnum.Center ? 1 : 0;
                int v = VerticalAlignment == AlignVertEnum.Center ? 1 : 0;
                return (DataGridViewContentAlignment)(1 << (v * 4 + h));
            }
        }
    }

    public class C1DisplayColumn
    {
        private readonly DataGridViewColumn column;
        internal C1DisplayColumn(DataGridViewColumn column) { this.column = column; HeadingStyle = new Style(); }
        public Style HeadingStyle { get; private set; }
        public bool Locked { get { return column.ReadOnly; } set { column.ReadOnly = value; } }

        internal void Apply()
        {
            column.HeaderCell.Style.Alignment = HeadingStyle.Alignment;
            if (!HeadingStyle.BackColor.IsEmpty) column.HeaderCell.Style.BackColor = HeadingStyle.BackColor;
        }
    }

    public class Split
    {
        private readonly C1TrueDBGrid grid;
        private readonly Dictionary<DataGridViewColumn, C1DisplayColumn> columns = new Dictionary<DataGridViewColumn, C1DisplayColumn>();
        internal Split(C1TrueDBGrid grid) { this.grid = grid; }

        public int ColumnCaptionHeight
        {
            get { return grid.ColumnHeadersHeight; }
            set { grid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing; grid.ColumnHeadersHeight = value; }
        }

        public C1DisplayColumn DisplayColumns(int index)
        {
            var column = grid.Columns[index];
            C1DisplayColumn display;
            if (!columns.TryGetValue(column, out display)) columns[column] = display = new C1DisplayColumn(column);
            return display;
        }

        internal void Apply() { foreach (var c in columns.Values) c.Apply(); }
    }

    public class GridLines
    {
        public Color Color { get; set; }
        public LineStyleEnum Style { get; set; }
    }

    public class PrintInfo { public PageSettings PageSettings { get; set; } }

    public class PreviewInfo
    {
        public Point Location { get; set; }
        public Size Size { get; set; }
        public double ZoomFactor { get; set; }
    }

    public class C1TrueDBGrid : DataGridView
    {
        private readonly Split split;

        public event EventHandler Change;

        public C1TrueDBGrid()
        {
            split = new Split(this);
            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            RowHeadersVisible = false;
            SelectionMode = DataGridViewSelectionMode.CellSelect;
            Images = new List<Image>();
            RowDivider = new GridLines();
            PrintInfo = new PrintInfo();
            PreviewInfo = new PreviewInfo();
        }

        /// <summary>
        /// These values are only stored in this stub; nothing draws a caption or uses the other
        /// settings, unlike the real grid.
        /// </summary>
        public string Caption { get; set; }
        public string PropBag { get; set; }
        public bool UseColumnStyles { get; set; }
        public MultiSelectEnum MultiSelect { get; set; }
        public TabActionEnum TabAction { get; set; }
        public List<Image> Images { get; private set; }
        public GridLines RowDivider { get; private set; }
        public PrintInfo PrintInfo { get; private set; }
        public PreviewInfo PreviewInfo { get; private set; }

        /// <summary>
        /// Any index gives the same single split here, while the real grid keeps a collection of
        /// splits, one per index.
        /// </summary>
        public Split Splits(int index) { return split; }

        public bool AllowUpdate { get { return !ReadOnly; } set { ReadOnly = !value; } }

        public void SetDataBinding(object dataSource, string dataMember)
        {
            DataSource = null;
            DataMember = dataMember;
            DataSource = dataSource;
            foreach (DataGridViewColumn c in Columns) c.SortMode = DataGridViewColumnSortMode.NotSortable;
        }

        /// <summary>
        /// The holdFields argument is ignored, so the columns are rebuilt from the data source; in
        /// the real grid, true keeps the current column layout.
        /// </summary>
        public void Rebind(bool holdFields)
        {
            var source = DataSource;
            SetDataBinding(source, DataMember);
        }

        /// <summary>
        /// The condition is ignored and only the style's alignment is applied, to every cell; the
        /// real grid applies the whole style, back color included, to the cells the condition
        /// selects.
        /// </summary>
        public void AddCellStyle(CellStyleFlag condition, Style style)
        {
            DefaultCellStyle.Alignment = style.Alignment;
            split.Apply();
        }

        /// <summary>Index of the current row.</summary>
        public object Bookmark
        {
            get { return CurrentCell == null ? -1 : CurrentCell.RowIndex; }
            set { int r = Convert.ToInt32(value); if (r < Rows.Count && Columns.Count > 0) CurrentCell = this[CurrentCell == null ? 0 : CurrentCell.ColumnIndex, r]; }
        }

        public int Col
        {
            get { return CurrentCell == null ? -1 : CurrentCell.ColumnIndex; }
            set { if (Rows.Count > 0 && value < Columns.Count) CurrentCell = this[value, CurrentCell == null ? 0 : CurrentCell.RowIndex]; }
        }

        /// <summary>True opens the current cell's editor; False commits it.</summary>
        public bool EditActive
        {
            get { return IsCurrentCellInEditMode; }
            set { if (value) BeginEdit(false); else EndEdit(); }
        }

        /// <summary>Commits the cell being edited to the bound data.</summary>
        public new void Update()
        {
            EndEdit();
            if (DataSource != null && BindingContext != null) BindingContext[DataSource, DataMember].EndCurrentEdit();
            base.Update();
        }

        protected override void OnCellValueChanged(DataGridViewCellEventArgs e)
        {
            base.OnCellValueChanged(e);
            Change?.Invoke(this, EventArgs.Empty);
        }
    }
}
