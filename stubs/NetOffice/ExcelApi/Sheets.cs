// Stands in for NetOffice.ExcelApi.Sheets (a workbook's Worksheets) and Worksheet of the Excel automation server.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace NetOffice.ExcelApi
{
    /// <summary>The sheets of a workbook, by position (from 1) or by name.</summary>
    public class Sheets : IEnumerable
    {
        private readonly List<Worksheet> _items = new List<Worksheet>();
        private readonly Workbook _workbook;

        internal Sheets(Workbook workbook) { _workbook = workbook; }

        public int Count { get { return _items.Count; } }

        /// <summary>
        /// A sheet by position or name. A workbook opened from a file shows the sheet named, since the
        /// file's content is not read; a new workbook has only the sheets it was given.
        /// </summary>
        public object this[object index]
        {
            get
            {
                if (index is string name)
                {
                    var ws = _items.FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));
                    if (ws != null) return ws;
                    if (_workbook.OpenedFrom == null) throw new NetOfficeException("Sheet '" + name + "' not found.");
                    return Append(name);
                }
                int i = Convert.ToInt32(index);
                if (_workbook.OpenedFrom != null) while (_items.Count < i) Append("Feuil" + (_items.Count + 1));
                return _items[i - 1];
            }
        }

        /// <summary>Adds a sheet before the active one (first if none), named as Excel names it.</summary>
        public object Add()
        {
            int n = _items.Count + 1;
            while (_items.Any(s => s.Name == "Feuil" + n)) n++;
            var ws = new Worksheet(_workbook, "Feuil" + n);
            int at = _workbook.Application.ActiveSheet != null ? _items.IndexOf(_workbook.Application.ActiveSheet) : 0;
            _items.Insert(at < 0 ? 0 : at, ws);
            _workbook.Application.ActiveSheet = ws;
            return ws;
        }

        internal Worksheet Append(string name)
        {
            var ws = new Worksheet(_workbook, name);
            _items.Add(ws);
            return ws;
        }

        internal void Remove(Worksheet ws) { _items.Remove(ws); }

        internal void MoveBefore(Worksheet ws, Worksheet before)
        {
            _items.Remove(ws);
            _items.Insert(_items.IndexOf(before), ws);
        }

        /// <summary>Enumerates a copy, so that a sheet can be deleted while the sheets are gone through.</summary>
        public IEnumerator GetEnumerator() { return _items.ToArray().GetEnumerator(); }
    }

    /// <summary>A sheet: the cells written, page breaks.</summary>
    public class Worksheet
    {
        internal readonly Dictionary<(int Row, int Column), Cell> CellStore = new Dictionary<(int, int), Cell>();

        internal Worksheet(Workbook workbook, string name)
        {
            Workbook = workbook;
            Name = name;
            HPageBreaks = new HPageBreaks();
        }

        public Workbook Workbook { get; }
        public string Name { get; set; }
        public HPageBreaks HPageBreaks { get; }
        public bool Deleted { get; private set; }

        /// <summary>All the sheet's cells; Cells(row, column) gives one.</summary>
        public Range Cells { get { return new ExcelApi.Range(this, 1, 1, ExcelApi.Range.MaxRows, ExcelApi.Range.MaxColumns, RangeCount.Cells); } }

        /// <summary>All the sheet's columns; Columns("A:A") gives some by address.</summary>
        public Range Columns { get { return new ExcelApi.Range(this, 1, 1, ExcelApi.Range.MaxRows, ExcelApi.Range.MaxColumns, RangeCount.Columns); } }

        /// <summary>A range by address ("B3", "B3:D5", "A:A") or by its two corner ranges.</summary>
        public Range Range(object cell1, object cell2 = null)
        {
            var a = cell1 as Range ?? ExcelApi.Range.Parse(this, Convert.ToString(cell1));
            if (cell2 == null) return a;
            var b = cell2 as Range ?? ExcelApi.Range.Parse(this, Convert.ToString(cell2));
            return new ExcelApi.Range(this, Math.Min(a.Row, b.Row), Math.Min(a.Column, b.Column),
                Math.Max(a.LastRow, b.LastRow), Math.Max(a.LastColumn, b.LastColumn), RangeCount.Cells);
        }

        /// <summary>The value written in a cell (row and column from 1), Nothing when empty.</summary>
        public object ValueAt(int row, int column)
        {
            return CellStore.TryGetValue((row, column), out var c) ? c.Value : null;
        }

        public void Select() { Workbook.Application.ActiveSheet = this; }

        public void Delete()
        {
            Deleted = true;
            Workbook.Worksheets.Remove(this);
            if (Workbook.Application.ActiveSheet == this) Workbook.Application.ActiveSheet = null;
        }

        public void Move(object before = null)
        {
            if (before is Worksheet ws && ws != this) Workbook.Worksheets.MoveBefore(this, ws);
        }

        internal Cell CellFor(int row, int column)
        {
            if (!CellStore.TryGetValue((row, column), out var c)) CellStore[(row, column)] = c = new Cell();
            return c;
        }
    }

    /// <summary>What was written in one cell.</summary>
    internal sealed class Cell
    {
        public object Value;
        public string FormulaLocal;
        public string FormulaR1C1;
        public object NumberFormat;
    }

    /// <summary>The horizontal page breaks of a sheet.</summary>
    public class HPageBreaks
    {
        private readonly List<int> _rows = new List<int>();

        /// <summary>Rows above which a page break was set.</summary>
        public IReadOnlyList<int> Rows { get { return _rows; } }

        public object Add(Range before)
        {
            _rows.Add(before.Row);
            return null;
        }
    }
}
