// Stand-in for the CAD program's drawing tables (Autodesk.AutoCAD.DatabaseServices.Table and
// TableStyle): a grid of rows and columns whose cells hold text contents; a new table has one
// row and one column.
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum CellAlignment { TopLeft = 1 }

    [Serializable]
    public sealed class TableStyle : DBObject
    {
        public double VerticalCellMargin { get; set; } = 0.06;
        public double HorizontalCellMargin { get; set; } = 0.06;
    }

    [Serializable]
    public sealed class CellContent
    {
        public object Value { get; set; }
        public double TextHeight { get; set; } = 0.18;
    }

    [Serializable]
    public sealed class CellContentsCollection
    {
        private readonly List<CellContent> contents = new List<CellContent>();

        public CellContent this[int index] { get { return contents[index]; } }

        public CellContent Add()
        {
            CellContent content = new CellContent();
            contents.Add(content);
            return content;
        }
    }

    [Serializable]
    public sealed class Cell
    {
        public CellContentsCollection Contents { get; } = new CellContentsCollection();

        public CellAlignment Alignment { get; set; } = CellAlignment.TopLeft;
    }

    /// <summary>A rectangle of cells, from its top-left to its bottom-right row and column.</summary>
    public class CellRange
    {
        internal CellRange(int topRow, int leftColumn, int bottomRow, int rightColumn)
        {
            TopRow = topRow;
            LeftColumn = leftColumn;
            BottomRow = bottomRow;
            RightColumn = rightColumn;
        }

        public int TopRow { get; private set; }
        public int LeftColumn { get; private set; }
        public int BottomRow { get; private set; }
        public int RightColumn { get; private set; }
    }

    public sealed class Row : CellRange
    {
        private readonly Table table;

        internal Row(Table table, int index) : base(index, 0, index, table.Columns.Count - 1) { this.table = table; }

        public double Height { get { return table.RowHeights[TopRow]; } set { table.RowHeights[TopRow] = value; } }
    }

    public sealed class Column : CellRange
    {
        private readonly Table table;

        internal Column(Table table, int index) : base(0, index, table.Rows.Count - 1, index) { this.table = table; }

        public double Width { get { return table.ColumnWidths[LeftColumn]; } set { table.ColumnWidths[LeftColumn] = value; } }
    }

    public sealed class RowsCollection
    {
        private readonly Table table;

        internal RowsCollection(Table table) { this.table = table; }

        public int Count { get { return table.RowHeights.Count; } }

        public Row this[int index] { get { return new Row(table, index); } }
    }

    public sealed class ColumnsCollection
    {
        private readonly Table table;

        internal ColumnsCollection(Table table) { this.table = table; }

        public int Count { get { return table.ColumnWidths.Count; } }

        public Column this[int index] { get { return new Column(table, index); } }
    }

    public sealed class CellsCollection
    {
        private readonly Table table;

        internal CellsCollection(Table table) { this.table = table; }

        public Cell this[int row, int column] { get { return table.CellRows[row][column]; } }
    }

    [Serializable]
    public sealed class Table : Entity
    {
        internal const string DxfName = "ACAD_TABLE";

        internal readonly List<double> RowHeights = new List<double> { 1 };
        internal readonly List<double> ColumnWidths = new List<double> { 1 };
        internal readonly List<List<Cell>> CellRows = new List<List<Cell>> { new List<Cell> { new Cell() } };
        private readonly List<int[]> merged = new List<int[]>();

        public ObjectId TableStyle { get; set; }

        public Point3d Position { get; set; }

        public RowsCollection Rows { get { return new RowsCollection(this); } }

        public ColumnsCollection Columns { get { return new ColumnsCollection(this); } }

        public CellsCollection Cells { get { return new CellsCollection(this); } }

        public void InsertRows(int row, double height, int rows)
        {
            for (int i = 0; i < rows; i++)
            {
                RowHeights.Insert(row, height);
                List<Cell> cells = new List<Cell>();
                for (int c = 0; c < ColumnWidths.Count; c++)
                    cells.Add(new Cell());
                CellRows.Insert(row, cells);
            }
        }

        public void InsertColumns(int column, double width, int columns)
        {
            for (int i = 0; i < columns; i++)
            {
                ColumnWidths.Insert(column, width);
                foreach (List<Cell> cells in CellRows)
                    cells.Insert(column, new Cell());
            }
        }

        /// <summary>The merged cells show the top-left cell's contents.</summary>
        public void MergeCells(CellRange range)
        {
            // Only the range is noted, in a list nothing else reads; the cells keep their own
            // contents and sizes.
            merged.Add(new[] { range.TopRow, range.LeftColumn, range.BottomRow, range.RightColumn });
        }
    }
}
