// Stand-in for the commercial FlexGrid (C1.Win.C1FlexGrid): a Windows Forms control that
// keeps a table of cell texts with fixed rows and columns, draws it, edits a cell in a text box or a
// drop-down list, and saves or prints its cells. Only the members Express calls are here.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
    public enum HighLightEnum { Never = 0, WithFocus = 2 }
    public enum FocusRectEnum { None = 0 }
    [Flags] public enum TreeStyleFlags { None = 0 }
    public enum FileFormatEnum { TextComma = 0, TextTab = 1 }
    [Flags] public enum FileFlags { None = 0, IncludeFixedCells = 1 }

    public class RowColEventArgs : EventArgs
    {
        public RowColEventArgs(int row, int col) { Row = row; Col = col; }
        public int Row { get; private set; }
        public int Col { get; private set; }
    }

    public delegate void RowColEventHandler(object sender, RowColEventArgs e);

    public class GridTree
    {
        public int Column { get; set; }
        public Color LineColor { get; set; }
        public TreeStyleFlags Style { get; set; }
    }

    public class GridPrinter
    {
        /// <summary>
        /// Footer always gives an empty string and cannot be set, and PrintGrid draws neither a
        /// footer nor FooterFont; the real printer settings let a footer be set.
        /// </summary>
        public string Footer { get; } = "";
        public Font FooterFont { get; set; }
    }

    /// <summary>
    /// No scroll bars are made, so rows and columns past the control's edge cannot be brought into
    /// view, as they can in the real grid.
    /// </summary>
    public class C1FlexGridBase : Control, ISupportInitialize
    {
        private class CellFormat { public bool? Bold; public Color? Fore, Back; }

        private readonly List<List<string>> cells = new List<List<string>>();
        private readonly Dictionary<long, CellFormat> formats = new Dictionary<long, CellFormat>();
        protected readonly List<int> rowHeights = new List<int>(), colWidths = new List<int>();
        protected readonly List<int> colAlignments = new List<int>(), fixedAlignments = new List<int>();
        private int cols, fixedRows = 1, fixedCols = 1, row = 1, col = 1;
        private Control editor;
        private int editRow, editCol;

        public event RowColEventHandler AfterEdit, BeforeEdit, CellButtonClick;
        public event EventHandler EnterCell;

        public C1FlexGridBase()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.Selectable, true);
            BackColor = SystemColors.Window;
            PrintParameters = new GridPrinter();
            // The tree settings are only stored; no outline lines or nodes are drawn in
            // Tree.Column, as the real grid draws them.
            Tree = new GridTree();
            SetSize(2, 2);
        }

        public void BeginInit() { }
        public void EndInit() { }

        public HighLightEnum HighLight { get; set; }
        public FocusRectEnum FocusRect { get; set; }
        public GridTree Tree { get; private set; }
        public GridPrinter PrintParameters { get; private set; }
        public string ComboList { get; set; } = "";

        // ---- cell model (row and column counts include the fixed ones) ----

        protected int RowCount { get { return cells.Count; } }
        protected int ColCount { get { return cols; } }

        protected void SetSize(int rowCount, int colCount)
        {
            while (cells.Count > rowCount) { cells.RemoveAt(cells.Count - 1); rowHeights.RemoveAt(rowHeights.Count - 1); }
            while (cells.Count < rowCount) { cells.Add(new List<string>()); rowHeights.Add(-1); }
            foreach (var r in cells)
            {
                while (r.Count > colCount) r.RemoveAt(r.Count - 1);
                while (r.Count < colCount) r.Add("");
            }
            while (colWidths.Count > colCount) { colWidths.RemoveAt(colWidths.Count - 1); colAlignments.RemoveAt(colAlignments.Count - 1); fixedAlignments.RemoveAt(fixedAlignments.Count - 1); }
            while (colWidths.Count < colCount) { colWidths.Add(-1); colAlignments.Add(-1); fixedAlignments.Add(-1); }
            cols = colCount;
            if (row >= rowCount) row = rowCount - 1;
            if (col >= colCount) col = colCount - 1;
            Invalidate();
        }

        protected int FixedRowCount { get { return fixedRows; } set { fixedRows = value; Invalidate(); } }
        protected int FixedColCount { get { return fixedCols; } set { fixedCols = value; Invalidate(); } }

        protected string GetCell(int r, int c) { return r >= 0 && r < cells.Count && c >= 0 && c < cols ? cells[r][c] : ""; }

        protected void SetCell(int r, int c, object value)
        {
            cells[r][c] = value == null ? "" : Convert.ToString(value);
            Invalidate();
        }

        protected void ClearCells()
        {
            foreach (var r in cells) for (int c = 0; c < r.Count; c++) r[c] = "";
            formats.Clear();
            Invalidate();
        }

        private CellFormat Format(int r, int c, bool create)
        {
            CellFormat f;
            long key = ((long)r << 32) | (uint)c;
            if (!formats.TryGetValue(key, out f) && create) formats[key] = f = new CellFormat();
            return f;
        }

        protected bool CellBold { get { var f = Format(row, col, false); return f != null && f.Bold == true; } set { Format(row, col, true).Bold = value; Invalidate(); } }
        protected Color CellFore { get { var f = Format(row, col, false); return f != null && f.Fore.HasValue ? f.Fore.Value : ForeColor; } set { Format(row, col, true).Fore = value; Invalidate(); } }
        protected Color CellBack { get { var f = Format(row, col, false); return f != null && f.Back.HasValue ? f.Back.Value : BackColor; } set { Format(row, col, true).Back = value; Invalidate(); } }

        protected int CurrentRow { get { return row; } set { MoveTo(value, col); } }
        protected int CurrentCol { get { return col; } set { MoveTo(row, value); } }

        private void MoveTo(int r, int c)
        {
            if (r == row && c == col) return;
            row = r; col = c;
            Invalidate();
            EnterCell?.Invoke(this, EventArgs.Empty);
        }

        // ---- layout: widths and heights are in pixels; -1 is the default ----

        protected int ColPixels(int c) { return colWidths[c] < 0 ? 64 : colWidths[c]; }
        protected int RowPixels(int r) { return rowHeights[r] < 0 ? Font.Height + 4 : rowHeights[r]; }

        private Rectangle CellRect(int r, int c)
        {
            int x = 0, y = 0;
            for (int i = 0; i < c; i++) x += ColPixels(i);
            for (int i = 0; i < r; i++) y += RowPixels(i);
            return new Rectangle(x, y, ColPixels(c), RowPixels(r));
        }

        private bool HitTest(Point p, out int r, out int c)
        {
            r = c = -1;
            for (int i = 0, y = 0; i < RowCount; y += RowPixels(i), i++) if (p.Y >= y && p.Y < y + RowPixels(i)) r = i;
            for (int i = 0, x = 0; i < cols; x += ColPixels(i), i++) if (p.X >= x && p.X < x + ColPixels(i)) c = i;
            return r >= 0 && c >= 0;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var g = e.Graphics;
            for (int r = 0; r < RowCount; r++)
                for (int c = 0; c < cols; c++)
                {
                    var rect = CellRect(r, c);
                    if (!rect.IntersectsWith(e.ClipRectangle)) continue;
                    bool isFixed = r < fixedRows || c < fixedCols;
                    var f = Format(r, c, false);
                    var back = f != null && f.Back.HasValue ? f.Back.Value : isFixed ? SystemColors.Control : BackColor;
                    // The current cell is highlighted whether or not the grid has focus, so
                    // WithFocus acts as always-on; in the real grid, that setting highlights only
                    // while the grid is focused.
                    if (r == row && c == col && !isFixed && HighLight != HighLightEnum.Never) back = SystemColors.Highlight;
                    using (var b = new SolidBrush(back)) g.FillRectangle(b, rect);
                    g.DrawRectangle(SystemPens.ControlDark, rect.X, rect.Y, rect.Width - 1, rect.Height - 1);
                    var font = f != null && f.Bold == true ? new Font(Font, FontStyle.Bold) : Font;
                    var fore = f != null && f.Fore.HasValue ? f.Fore.Value : ForeColor;
                    TextRenderer.DrawText(g, cells[r][c], font, rect, fore, Flags(isFixed ? fixedAlignments[c] : colAlignments[c]));
                }
        }

        // Classic alignment codes: 0-2 left, 3-5 centre, 6-8 right (top, centre, bottom).
        private static TextFormatFlags Flags(int alignment)
        {
            var flags = TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis;
            if (alignment >= 3 && alignment <= 5) flags |= TextFormatFlags.HorizontalCenter;
            else if (alignment >= 6 && alignment <= 8) flags |= TextFormatFlags.Right;
            return flags;
        }

        // ---- editing ----

        protected virtual bool CanEdit { get { return true; } }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Focus();
            int r, c;
            if (!HitTest(e.Location, out r, out c) || r < fixedRows || c < fixedCols) return;
            bool same = r == row && c == col;
            MoveTo(r, c);
            if (same) StartEditing(r, c);
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (!char.IsControl(e.KeyChar) && StartEditing(row, col) && editor is TextBox)
            {
                var box = (TextBox)editor;
                box.Text = e.KeyChar.ToString();
                box.SelectionStart = 1;
                e.Handled = true;
            }
        }

        protected override bool IsInputKey(Keys keyData)
        {
            return keyData == Keys.Enter || keyData == Keys.F2 || base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            // Only Enter, F2, Up and Down are handled here; Left, Right, Tab, Home, End and the
            // page keys do not move the cursor as they do in the real grid.
            if (e.KeyCode == Keys.Enter || e.KeyCode == Keys.F2) StartEditing(row, col);
            else if (e.KeyCode == Keys.Down && row < RowCount - 1) MoveTo(row + 1, col);
            else if (e.KeyCode == Keys.Up && row > fixedRows) MoveTo(row - 1, col);
        }

        /// <summary>Opens the editor of a cell: a drop-down list where ComboList holds items, the cell
        /// button where it is "...", else a text box.</summary>
        public bool StartEditing(int r, int c)
        {
            FinishEditing();
            if (r < fixedRows || c < fixedCols || r >= RowCount || c >= cols) return false;
            MoveTo(r, c);
            if (!CanEdit) return false;
            BeforeEdit?.Invoke(this, new RowColEventArgs(r, c));
            if (!CanEdit) return false;
            string list = ComboList ?? "";
            // The real grid draws a small button in the cell for "..." and raises CellButtonClick
            // when the user clicks it; here, starting an edit raises the event at once, and no
            // button is drawn.
            if (list == "...")
            {
                CellButtonClick?.Invoke(this, new RowColEventArgs(r, c));
                return false;
            }
            editRow = r; editCol = c;
            if (list.Length > 0)
            {
                var combo = new ComboBox { DropDownStyle = list.StartsWith("|") ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList };
                combo.Items.AddRange(list.TrimStart('|').Split('|'));
                // The list drops as wide as its widest entry, however narrow the cell.
                combo.DropDownWidth = ColPixels(c);
                foreach (string item in combo.Items) combo.DropDownWidth = Math.Max(combo.DropDownWidth, TextRenderer.MeasureText(item, Font).Width + SystemInformation.VerticalScrollBarWidth);
                combo.Text = cells[r][c];
                combo.SelectedIndex = combo.Items.IndexOf(cells[r][c]);
                combo.SelectionChangeCommitted += (s, e) => BeginInvokeFinish();
                editor = combo;
            }
            else editor = new TextBox { Text = cells[r][c], BorderStyle = BorderStyle.None };
            editor.Bounds = CellRect(r, c);
            editor.Leave += (s, e) => FinishEditing();
            Controls.Add(editor);
            editor.Focus();
            return true;
        }

        // Enter and Escape in the open editor end or cancel its edit, and the grid keeps the focus; they do not
        // reach the form's AcceptButton or CancelButton.
        protected override bool ProcessDialogKey(Keys keyData)
        {
            if (editor == null || (keyData != Keys.Enter && keyData != Keys.Escape)) return base.ProcessDialogKey(keyData);
            if (keyData == Keys.Enter) FinishEditing(); else CancelEditing();
            Focus();
            return true;
        }

        private void BeginInvokeFinish()
        {
            if (IsHandleCreated) BeginInvoke((Action)(() => FinishEditing()));
            else FinishEditing();
        }

        public Control Editor { get { return editor; } }

        /// <summary>Writes the editor's text into its cell and raises AfterEdit.</summary>
        public void FinishEditing()
        {
            var e = editor;
            if (e == null) return;
            editor = null;
            cells[editRow][editCol] = e.Text;
            Controls.Remove(e);
            e.Dispose();
            Invalidate();
            AfterEdit?.Invoke(this, new RowColEventArgs(editRow, editCol));
        }

        private void CancelEditing()
        {
            var e = editor;
            editor = null;
            Controls.Remove(e);
            e.Dispose();
        }

        // ---- saving and printing ----

        public void SaveGrid(string fileName, FileFormatEnum format, FileFlags flags)
        {
            string sep = format == FileFormatEnum.TextTab ? "\t" : ",";
            using (var w = new StreamWriter(fileName))
                for (int r = (flags & FileFlags.IncludeFixedCells) != 0 ? 0 : fixedRows; r < RowCount; r++)
                {
                    var line = new List<string>();
                    for (int c = (flags & FileFlags.IncludeFixedCells) != 0 ? 0 : fixedCols; c < cols; c++)
                    {
                        string s = cells[r][c];
                        line.Add(sep == "," && (s.Contains(",") || s.Contains("\"")) ? "\"" + s.Replace("\"", "\"\"") + "\"" : s);
                    }
                    w.WriteLine(string.Join(sep, line));
                }
        }

        /// <summary>Prints the cells as a table, margins in hundredths of an inch; orientation 2 is landscape.</summary>
        public bool PrintGrid(string docName, bool showDialog, int orientation, int marginLR, int marginTB)
        {
            // The showDialog argument is ignored: the document goes straight to the default
            // printer with no print dialog, and the method returns true even when printing is not
            // confirmed.
            var doc = new PrintDocument { DocumentName = docName };
            doc.DefaultPageSettings.Landscape = orientation == 2;
            doc.DefaultPageSettings.Margins = new Margins(marginLR, marginLR, marginTB, marginTB);
            int next = 0;
            doc.PrintPage += (s, e) =>
            {
                float y = e.MarginBounds.Top, scale = 1f;
                int width = 0;
                for (int c = 0; c < cols; c++) width += ColPixels(c);
                if (width > e.MarginBounds.Width) scale = e.MarginBounds.Width / (float)width;
                for (; next < RowCount && y < e.MarginBounds.Bottom; next++)
                {
                    float x = e.MarginBounds.Left, h = RowPixels(next) * scale;
                    for (int c = 0; c < cols; c++)
                    {
                        float w = ColPixels(c) * scale;
                        e.Graphics.DrawRectangle(Pens.Gray, x, y, w, h);
                        e.Graphics.DrawString(cells[next][c], Font, Brushes.Black, new RectangleF(x, y, w, h));
                        x += w;
                    }
                    y += h;
                }
                e.HasMorePages = next < RowCount;
            };
            doc.Print();
            return true;
        }

        // Widens columns c1..c2 to fit their texts, plus extra pixels.
        protected void FitColumns(int c1, int c2, bool equal, int extra)
        {
            using (var g = CreateGraphics())
            {
                int widest = 0;
                for (int c = c1; c <= c2; c++)
                {
                    int w = 0;
                    for (int r = 0; r < RowCount; r++) w = Math.Max(w, (int)g.MeasureString(cells[r][c], Font).Width + 6);
                    colWidths[c] = w + extra;
                    widest = Math.Max(widest, colWidths[c]);
                }
                if (equal) for (int c = c1; c <= c2; c++) colWidths[c] = widest;
            }
            Invalidate();
        }
    }
}
