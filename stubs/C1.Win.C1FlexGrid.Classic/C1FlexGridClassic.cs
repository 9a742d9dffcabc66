// Stand-in for the commercial FlexGrid Classic (C1.Win.C1FlexGrid.Classic): the VB6-style
// API (Rows, Cols, Row, Col, Text, indexed ColWidth/RowHeight/alignment) over the FlexGrid stand-in's
// cells. Only the members Express calls are here.
using System;
using System.Collections.Generic;
using System.Drawing;

namespace C1.Win.C1FlexGrid.Classic
{
    public enum AllowUserResizeSettings { None = 0, flexResizeNone = 0 }
    public enum ExplorerBarSettings { None = 0, flexExNone = 0 }
    public enum OutlineBarSettings { None = 0, flexOutlineBarNone = 0 }
    public enum MergeSettings { flexMergeNever = 0, flexMergeFree = 1, RestrictRows = 2 }
    public enum RedrawSettings { flexRDNone = 0, flexRDDirect = 1 }
    public enum EditableSettings { flexEDNone = 0, flexEDKbdMouse = 2 }
    public enum SelModeSettings { flexSelectionFree = 0, flexSelectionByRow = 1 }
    public enum CellPropertySettings { flexcpText = 0 }
    public enum AlignmentSettings { flexAlignLeftTop = 0, flexAlignCenterCenter = 4, flexAlignRightCenter = 7 }

    /// <summary>A property indexed by row or column, read and written as Grid.Name(i).</summary>
    public class IndexedProperty<T>
    {
        private readonly Func<int, T> get;
        private readonly Action<int, T> set;
        internal IndexedProperty(Func<int, T> get, Action<int, T> set) { this.get = get; this.set = set; }
        public T this[int index] { get { return get(index); } set { set(index, value); } }
    }

    public class CellProperty
    {
        private readonly C1FlexGridClassic grid;
        internal CellProperty(C1FlexGridClassic grid) { this.grid = grid; }
        /// <summary>
        /// The setting argument is ignored, so every call reads or writes the cell's text; in the
        /// real grid, Cell returns or sets whichever property the setting names.
        /// </summary>
        public object this[CellPropertySettings setting, int row, int col]
        {
            get { return grid.TextMatrix(row, col); }
            set { grid.SetTextMatrix(row, col, value); }
        }
    }

    public class C1FlexGridClassic : C1FlexGridBase
    {
        private readonly HashSet<int> mergeRows = new HashSet<int>(), mergeCols = new HashSet<int>();
        private RedrawSettings redraw = RedrawSettings.flexRDDirect;

        public C1FlexGridClassic()
        {
            ColWidth = new IndexedProperty<int>(ColPixels, (c, v) => { colWidths[c] = v; Invalidate(); });
            RowHeight = new IndexedProperty<int>(RowPixels, (r, v) => { rowHeights[r] = v; Invalidate(); });
            ColAlignment = new IndexedProperty<AlignmentSettings>(c => (AlignmentSettings)colAlignments[c], (c, v) => { colAlignments[c] = (int)v; Invalidate(); });
            FixedAlignment = new IndexedProperty<AlignmentSettings>(c => (AlignmentSettings)fixedAlignments[c], (c, v) => { fixedAlignments[c] = (int)v; Invalidate(); });
            MergeRow = new IndexedProperty<bool>(r => mergeRows.Contains(r), (r, v) => { if (v) mergeRows.Add(r); else mergeRows.Remove(r); });
            MergeCol = new IndexedProperty<bool>(c => mergeCols.Contains(c), (c, v) => { if (v) mergeCols.Add(c); else mergeCols.Remove(c); });
            Cell = new CellProperty(this);
        }

        public int Rows { get { return RowCount; } set { SetSize(value, ColCount); } }
        public int Cols { get { return ColCount; } set { SetSize(RowCount, value); } }
        public int FixedRows { get { return FixedRowCount; } set { FixedRowCount = value; } }
        public int FixedCols { get { return FixedColCount; } set { FixedColCount = value; } }
        public int Row { get { return CurrentRow; } set { CurrentRow = value; } }
        public int Col { get { return CurrentCol; } set { CurrentCol = value; } }
        /// <summary>
        /// This is always the current row, because this stub has no range selection; in the real
        /// grid, RowSel is the row where an extended selection ends.
        /// </summary>
        public int RowSel { get { return CurrentRow; } }

        /// <summary>Text of the current cell (Row, Col).</summary>
        public override string Text
        {
            get { return GetCell(Row, Col); }
            set { SetCell(Row, Col, value); }
        }

        public string TextMatrix(int row, int col) { return GetCell(row, col); }
        public void SetTextMatrix(int row, int col, object value) { SetCell(row, col, value); }

        public CellProperty Cell { get; private set; }
        public IndexedProperty<int> ColWidth { get; private set; }
        public IndexedProperty<int> RowHeight { get; private set; }
        public IndexedProperty<AlignmentSettings> ColAlignment { get; private set; }
        public IndexedProperty<AlignmentSettings> FixedAlignment { get; private set; }
        public IndexedProperty<bool> MergeRow { get; private set; }
        public IndexedProperty<bool> MergeCol { get; private set; }

        // The upgraded code also calls the accessors by name.
        public void set_ColWidth(int col, int value) { ColWidth[col] = value; }
        public void set_RowHeight(int row, int value) { RowHeight[row] = value; }
        public int get_RowHeight(int row) { return RowHeight[row]; }
        public void set_ColAlignment(int col, AlignmentSettings value) { ColAlignment[col] = value; }
        public void set_FixedAlignment(int col, AlignmentSettings value) { FixedAlignment[col] = value; }
        public void set_MergeRow(int row, bool value) { MergeRow[row] = value; }
        public void set_MergeCol(int col, bool value) { MergeCol[col] = value; }

        public bool CellFontBold { get { return CellBold; } set { CellBold = value; } }
        public Color CellForeColor { get { return CellFore; } set { CellFore = value; } }
        public Color CellBackColor { get { return CellBack; } set { CellBack = value; } }

        public EditableSettings Editable { get; set; } = EditableSettings.flexEDNone;
        protected override bool CanEdit { get { return Editable != EditableSettings.flexEDNone; } }

        public RedrawSettings Redraw
        {
            get { return redraw; }
            // Setting flexRDNone does not stop painting here, because the other setters still
            // invalidate the control; the real grid holds off repainting until Redraw is turned
            // back on.
            set { redraw = value; if (value != RedrawSettings.flexRDNone) Invalidate(); }
        }

        public void Clear() { ClearCells(); }

        public void AutoSize(int col1, int col2, bool equal, int extraSpace) { FitColumns(col1, col2, equal, extraSpace); }

        /// <summary>
        /// MergeCells and the settings below it, like MergeRow and MergeCol above, are only stored.
        /// No cells are merged, users cannot resize columns, and no explorer or outline bar
        /// appears, unlike the real grid.
        /// </summary>
        public MergeSettings MergeCells { get; set; }
        public AllowUserResizeSettings AllowUserResizing { get; set; }
        public ExplorerBarSettings ExplorerBar { get; set; }
        public OutlineBarSettings OutlineBar { get; set; }
        public SelModeSettings SelectionMode { get; set; }
        public int OutlineCol { get; set; }
        public int AutoSearchDelay { get; set; }
        public bool ExtendLastCol { get; set; }
        public bool AllowSelection { get; set; } = true;
        public bool AllowBigSelection { get; set; } = true;
        public Color GridColorFixed { get; set; }
        public Color SheetBorder { get; set; }
        public Color TreeColor { get; set; }
        public Color BackColorSel { get; set; }
        public Image NodeOpenPicture { get; set; }
        public Image NodeClosedPicture { get; set; }
        public string StyleInfo { get; set; }
    }
}
