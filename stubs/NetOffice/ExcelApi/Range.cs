// Stands in for NetOffice.ExcelApi.Range, Font, Borders and Border of the Excel automation server.
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using NetOffice.ExcelApi.Enums;

namespace NetOffice.ExcelApi
{
    internal enum RangeCount { Cells, Columns, Rows }

    /// <summary>
    /// A block of cells of a sheet. Values, local formulas and number formats go into the sheet's cells;
    /// merges are kept by address; the look (font, alignment, borders) is kept on the range only.
    /// </summary>
    public class Range
    {
        internal const int MaxRows = 1048576;
        internal const int MaxColumns = 16384;
        private readonly Worksheet _sheet;
        private readonly RangeCount _countBy;

        internal Range(Worksheet sheet, int row, int column, int lastRow, int lastColumn, RangeCount countBy)
        {
            _sheet = sheet;
            Row = row; Column = column; LastRow = lastRow; LastColumn = lastColumn;
            _countBy = countBy;
            // Formatting lives on this Range object only; Excel keeps it on the cells, where any
            // later range over them sees it.
            Font = new Font();
            Borders = new Borders();
        }

        public int Row { get; }
        public int Column { get; }
        internal int LastRow { get; }
        internal int LastColumn { get; }
        public Font Font { get; }
        /// <summary>The borders by side: Borders(XlBordersIndex.xlEdgeLeft).</summary>
        public Borders Borders { get; }
        public object HorizontalAlignment { get; set; }
        public object VerticalAlignment { get; set; }
        public object Orientation { get; set; }
        public object ColumnWidth { get; set; }

        /// <summary>A1-style address, e.g. "B3:D5".</summary>
        public string Address
        {
            get
            {
                // Gives a relative "B3:D5"; Excel's default Address is absolute, "$B$3:$D$5".
                string a = ColumnName(Column) + Row;
                return (Row == LastRow && Column == LastColumn) ? a : a + ":" + ColumnName(LastColumn) + LastRow;
            }
        }

        /// <summary>Cells, columns or rows in the range, as the range was taken.</summary>
        public int Count
        {
            get
            {
                switch (_countBy)
                {
                    case RangeCount.Columns: return LastColumn - Column + 1;
                    case RangeCount.Rows: return LastRow - Row + 1;
                    default: return (LastRow - Row + 1) * (LastColumn - Column + 1);
                }
            }
        }

        public Range Columns { get { return new Range(_sheet, Row, Column, LastRow, LastColumn, RangeCount.Columns); } }
        public Range Rows { get { return new Range(_sheet, Row, Column, LastRow, LastColumn, RangeCount.Rows); } }

        /// <summary>Cells(row, column) relative to the range; Columns("A:A") by address.</summary>
        public Range this[object rowIndex, object columnIndex = null]
        {
            get
            {
                if (columnIndex == null && rowIndex is string address)
                {
                    var r = Parse(_sheet, address);
                    return new Range(_sheet, r.Row, r.Column, r.LastRow, r.LastColumn, _countBy);
                }
                int row = Row + Convert.ToInt32(rowIndex) - 1;
                int col = Column + Convert.ToInt32(columnIndex ?? 1) - 1;
                return new Range(_sheet, row, col, row, col, RangeCount.Cells);
            }
        }

        /// <summary>The first cell's value; setting writes every cell of the range.</summary>
        public object Value
        {
            // Gives the first cell only; Excel gives a two-dimensional array for a multi-cell
            // range.
            get { return _sheet.ValueAt(Row, Column); }
            set { foreach (var c in EachCell()) c.Value = value; }
        }

        public object Value2
        {
            // Same as Value here; in Excel, Value2 gives dates and currency as plain numbers.
            get { return Value; }
            set { Value = value; }
        }

        /// <summary>
        /// Formulas are stored as text, never evaluated or converted between notations, unlike
        /// Excel.
        /// </summary>
        public string FormulaLocal
        {
            get { return _sheet.CellStore.TryGetValue((Row, Column), out var c) ? c.FormulaLocal : null; }
            set { foreach (var c in EachCell()) c.FormulaLocal = value; }
        }

        /// <summary>The formula in R1C1 notation written in the first cell; setting writes every cell of the range.</summary>
        public string FormulaR1C1
        {
            get { return _sheet.CellStore.TryGetValue((Row, Column), out var c) ? c.FormulaR1C1 : null; }
            set { foreach (var c in EachCell()) c.FormulaR1C1 = value; }
        }

        public object NumberFormat
        {
            get { return _sheet.CellStore.TryGetValue((Row, Column), out var c) ? c.NumberFormat : null; }
            set { foreach (var c in EachCell()) c.NumberFormat = value; }
        }

        public object Merge(object across = null)
        {
            // Merges nothing in this stub, unlike Excel, which merges the range's cells.
            return null;
        }

        public object AutoFit()
        {
            // Does nothing here, unlike Excel, which fits the widths or heights to the content.
            return null;
        }

        private IEnumerable<Cell> EachCell()
        {
            for (int r = Row; r <= LastRow; r++)
                for (int c = Column; c <= LastColumn; c++)
                    yield return _sheet.CellFor(r, c);
        }

        internal static Range Parse(Worksheet sheet, string address)
        {
            var parts = address.Replace("$", "").Split(':');
            var a = ParseCell(parts[0], true);
            var b = parts.Length > 1 ? ParseCell(parts[1], false) : a;
            return new Range(sheet, a.Item1, a.Item2, b.Item1, b.Item2, RangeCount.Cells);
        }

        private static Tuple<int, int> ParseCell(string cell, bool first)
        {
            var m = Regex.Match(cell.Trim().ToUpperInvariant(), "^([A-Z]*)([0-9]*)$");
            if (!m.Success || cell.Trim().Length == 0) throw new NetOfficeException("Bad cell address '" + cell + "'.");
            int col = 0;
            foreach (char ch in m.Groups[1].Value) col = col * 26 + (ch - 'A' + 1);
            int row = m.Groups[2].Value.Length > 0 ? int.Parse(m.Groups[2].Value) : 0;
            if (col == 0) col = first ? 1 : MaxColumns;
            if (row == 0) row = first ? 1 : MaxRows;
            return Tuple.Create(row, col);
        }

        private static string ColumnName(int column)
        {
            string s = "";
            for (; column > 0; column = (column - 1) / 26) s = (char)('A' + (column - 1) % 26) + s;
            return s;
        }
    }

    public class Font
    {
        public object Bold { get; set; }
        public object Italic { get; set; }
        public object Underline { get; set; }
        public object Size { get; set; }
    }

    /// <summary>The borders of a range by side.</summary>
    public class Borders
    {
        private readonly Dictionary<XlBordersIndex, Border> _items = new Dictionary<XlBordersIndex, Border>();

        public Border this[XlBordersIndex index]
        {
            get
            {
                if (!_items.TryGetValue(index, out var b)) _items[index] = b = new Border();
                return b;
            }
        }
    }

    public class Border
    {
        public object LineStyle { get; set; }
        public object Weight { get; set; }
        public object ColorIndex { get; set; }
    }
}
