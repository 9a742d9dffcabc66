/*
 * Models a grid for web pages: a Matrix holds column objects and rows, each row holds cells made
 * by those columns, and MatrixGui writes the whole grid as an HTML table. Columns print in
 * DisplayIndex order, but each cell is found by its column's position in Columns, so a row's cells
 * must be built with CreateCells after the columns are set. During rendering each row registers
 * with the page as an event target; a click in the browser comes back to the row's OnWebEvent,
 * which raises RowSelected on the grid. Every cell writes itself according to its kind: text, a
 * header caption, a tool strip or an empty placeholder.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Renritor.Forms.Ui.Interfaces;
using Renritor.Forms.UserControls.ToolStripWeb;
using Page = Renritor.Forms.Web.Page;

namespace Renritor.Forms.UserControls.GridView.Matrix
{
    /// <summary>
    /// A grid: its columns (each making the cells of its kind), then its rows; a click on a row in the
    /// browser raises <see cref="RowSelected"/>.
    /// </summary>
    public class Matrix : Control
    {
        /// <summary>
        /// The order of adding here gives each column its index into a row's Cells, whatever its
        /// DisplayIndex.
        /// </summary>
        private readonly List<MatrixColumn> columns = new List<MatrixColumn>();
        private readonly MatrixRowCollection rows = new MatrixRowCollection();

        public List<MatrixColumn> Columns
        {
            get { return columns; }
        }

        public MatrixRowCollection Rows
        {
            get { return rows; }
        }

        public event EventHandler<RowSelectedEventArgs> RowSelected;

        /// <summary>
        /// Called from MatrixRow.OnWebEvent; the handler is copied first so that a handler removed
        /// between the null check and the call cannot cause a null call.
        /// </summary>
        internal void OnRowSelected(MatrixRow row)
        {
            EventHandler<RowSelectedEventArgs> handler = RowSelected;
            if (handler != null)
                handler(this, new RowSelectedEventArgs(row));
        }

        /// <summary>The columns in the order they show.</summary>
        private List<MatrixColumn> DisplayedColumns()
        {
            List<MatrixColumn> shown = new List<MatrixColumn>(columns);
            // Sorts a copy by DisplayIndex and breaks ties by position in Columns, since List.Sort
            // alone is not stable; for example, columns A, B, C with DisplayIndex 1, 0, 1 show as
            // B, A, C.
            shown.Sort((a, b) => a.DisplayIndex != b.DisplayIndex ? a.DisplayIndex.CompareTo(b.DisplayIndex) : columns.IndexOf(a).CompareTo(columns.IndexOf(b)));
            return shown;
        }

        protected override Ui.Web.Control CreateGui()
        {
            return new MatrixGui(this);
        }

        public class RowSelectedEventArgs : EventArgs
        {
            public RowSelectedEventArgs(MatrixRow row)
            {
                Row = row;
            }

            public MatrixRow Row { get; private set; }
        }

        private class MatrixGui : Ui.Web.Control
        {
            private readonly Matrix matrix;

            public MatrixGui(Matrix matrix)
                : base(matrix)
            {
                this.matrix = matrix;
            }

            public override void Render(Page page)
            {
                // The displayed order is worked out once per render and used for the header and
                // for every row.
                List<MatrixColumn> shown = matrix.DisplayedColumns();
                page.WriteLine("<table class='Matrix' cellspacing='0' style='width:100%'>");
                page.Write("<tr>");
                foreach (MatrixColumn column in shown)
                    column.HeaderCell.Render(page);
                page.WriteLine("</tr>");
                foreach (MatrixRow row in matrix.rows)
                {
                    // The row is registered on every render so the page can route its click back;
                    // the onclick script carries the row's id with an empty value.
                    page.Register(row);
                    page.Write("<tr onclick='" + Attribute(EventScript(row, string.Empty)) + "'>");
                    foreach (MatrixColumn column in shown)
                    {
                        // The cell is looked up by the column's place in Columns, not by its
                        // displayed place; a row with fewer cells than columns gets no td for the
                        // missing ones, so its later cells shift left.
                        int index = matrix.columns.IndexOf(column);
                        if (index < row.Cells.Count)
                            row.Cells[index].Render(page);
                    }
                    page.WriteLine("</tr>");
                }
                page.WriteLine("</table>");
            }
        }
    }

    /// <summary>The rows of a grid.</summary>
    public class MatrixRowCollection : IEnumerable<MatrixRow>
    {
        private readonly List<MatrixRow> rows = new List<MatrixRow>();

        public int Count
        {
            get { return rows.Count; }
        }

        public MatrixRow this[int index]
        {
            get { return rows[index]; }
        }

        public void Add(MatrixRow row)
        {
            rows.Add(row);
        }

        public void Clear()
        {
            rows.Clear();
        }

        public IEnumerator<MatrixRow> GetEnumerator()
        {
            // Enumerates a copy, so Add or Clear during a foreach does not throw, and the loop
            // sees the rows as they were when it began.
            return ((IEnumerable<MatrixRow>)rows.ToArray()).GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>A row of a grid: a cell for each column, made by <see cref="CreateCells"/>.</summary>
    public class MatrixRow : IWebEventTarget
    {
        private readonly List<MatrixCell> cells = new List<MatrixCell>();

        public MatrixRow(Matrix matrix)
        {
            Matrix = matrix;
            // A new id for each row, through which the page routes the row's click back to
            // OnWebEvent.
            Guid = System.Guid.NewGuid().ToString();
        }

        public Matrix Matrix { get; private set; }

        public string Guid { get; private set; }

        /// <summary>The cells, in the order of the grid's columns.</summary>
        public List<MatrixCell> Cells
        {
            get { return cells; }
        }

        /// <summary>Makes the row's cells anew, one of each column's kind.</summary>
        public void CreateCells()
        {
            // Clearing first means a second call rebuilds exactly one cell per column instead of
            // appending, and any earlier cell values are lost.
            cells.Clear();
            foreach (MatrixColumn column in Matrix.Columns)
                cells.Add(column.CreateCell(this));
        }

        /// <summary>The browser clicked the row.</summary>
        public void OnWebEvent(string value)
        {
            // The posted value is ignored, since a row click carries only the row's identity.
            Matrix.OnRowSelected(this);
        }
    }

    /// <summary>A column of a grid: its caption, width and place; it makes the cells of its kind.</summary>
    public abstract class MatrixColumn
    {
        protected MatrixColumn(Matrix matrix)
        {
            Matrix = matrix;
            // Each column owns its header cell, which has no row.
            HeaderCell = new MatrixColumnHeaderCell(this);
        }

        public Matrix Matrix { get; private set; }

        public string Caption { get; set; }

        public int Width { get; set; }

        /// <summary>Whether the column takes the width the others leave.</summary>
        public bool AutoSize { get; set; }

        public int DisplayIndex { get; set; }

        public MatrixColumnHeaderCell HeaderCell { get; private set; }

        public abstract MatrixCell CreateCell(MatrixRow row);

        internal string Style
        {
            // AutoSize or a width of zero or less writes no style and leaves the size to the
            // browser; a Width of 80 gives " style='width:80px'".
            get { return AutoSize || Width <= 0 ? string.Empty : " style='width:" + Width + "px'"; }
        }
    }

    /// <summary>A column of texts.</summary>
    public class MatrixTextBoxColumn : MatrixColumn
    {
        public MatrixTextBoxColumn(Matrix matrix)
            : base(matrix)
        {
        }

        public override MatrixCell CreateCell(MatrixRow row)
        {
            return new MatrixCell(row, this);
        }
    }

    /// <summary>A column with a tool strip in each cell.</summary>
    public class MatrixToolStripColumn : MatrixColumn
    {
        public MatrixToolStripColumn(Matrix matrix)
            : base(matrix)
        {
        }

        public override MatrixCell CreateCell(MatrixRow row)
        {
            return new MatrixToolStripCell(row, this);
        }
    }

    /// <summary>An empty column filling the rest of the row.</summary>
    public class MatrixPlaceholderColumn : MatrixColumn
    {
        public MatrixPlaceholderColumn(Matrix matrix)
            : base(matrix)
        {
        }

        public override MatrixCell CreateCell(MatrixRow row)
        {
            return new MatrixPlaceholderCell(row, this);
        }
    }

    /// <summary>A cell of a grid: its value, shown as text.</summary>
    public class MatrixCell
    {
        public MatrixCell(MatrixRow owningRow, MatrixColumn owningColumn)
        {
            OwningRow = owningRow;
            OwningColumn = owningColumn;
        }

        public MatrixRow OwningRow { get; private set; }

        public MatrixColumn OwningColumn { get; private set; }

        public object Value { get; set; }

        internal virtual void Render(Page page)
        {
            // A null value shows as an empty cell; any other value goes through ToString and is
            // HTML-encoded.
            page.Write("<td" + OwningColumn.Style + ">" + System.Web.HttpUtility.HtmlEncode(Value == null ? string.Empty : Value.ToString()) + "</td>");
        }
    }

    /// <summary>The caption of a column, in the grid's first line.</summary>
    public class MatrixColumnHeaderCell : MatrixCell
    {
        public MatrixColumnHeaderCell(MatrixColumn column)
            : base(null, column)
        {
        }

        internal override void Render(Page page)
        {
            page.Write("<th" + OwningColumn.Style + ">" + System.Web.HttpUtility.HtmlEncode(OwningColumn.Caption ?? string.Empty) + "</th>");
        }
    }

    /// <summary>A cell holding a tool strip; its value is the object its buttons act on.</summary>
    public class MatrixToolStripCell : MatrixCell
    {
        /// <summary>
        /// Each cell gets its own tool strip when it is made, so rebuilding the cells with
        /// CreateCells also makes new strips.
        /// </summary>
        private readonly ToolStrip toolStrip = new ToolStrip();

        public MatrixToolStripCell(MatrixRow owningRow, MatrixColumn owningColumn)
            : base(owningRow, owningColumn)
        {
        }

        public ToolStrip ToolStrip
        {
            get { return toolStrip; }
        }

        internal override void Render(Page page)
        {
            page.Write("<td" + OwningColumn.Style + ">");
            // The strip writes its own HTML through its Gui, inside the cell's td.
            toolStrip.Gui.Render(page);
            page.Write("</td>");
        }
    }

    /// <summary>An empty cell.</summary>
    public class MatrixPlaceholderCell : MatrixCell
    {
        public MatrixPlaceholderCell(MatrixRow owningRow, MatrixColumn owningColumn)
            : base(owningRow, owningColumn)
        {
        }

        internal override void Render(Page page)
        {
            // Unlike the other cells, it writes no width style, whatever the column's Width is.
            page.Write("<td></td>");
        }
    }
}
