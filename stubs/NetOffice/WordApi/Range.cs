// Stands in for NetOffice.WordApi.Range, Font, Tables/Table, Rows/Row and Cell of the Word automation server.
using System;
using System.Collections.Generic;

namespace NetOffice.WordApi
{
    /// <summary>A stretch of a document: its text, font, and the table it holds.</summary>
    public class Range
    {
        public string Text { get; set; }
        public Font Font { get; } = new Font();
        /// <summary>The tables in the range: Tables(1) is the one a bookmark covers.</summary>
        public Tables Tables { get; } = new Tables();
    }

    public class Tables
    {
        private Table _table;

        /// <summary>Tables(1): the table of the range, made when first asked for.</summary>
        public Table this[int index]
        {
            get { return _table ?? (_table = new Table()); }
        }
    }

    public class Font
    {
        public string Name { get; set; }
        public float Size { get; set; }
        public int Bold { get; set; }
        public int Italic { get; set; }
        public int Underline { get; set; }
    }

    /// <summary>
    /// A table as rows of cell texts. The template is not read, so the table starts empty and gets the
    /// rows and columns the cells named reach.
    /// </summary>
    public class Table
    {
        internal readonly List<List<string>> Data = new List<List<string>>();

        public Table() { Rows = new Rows(this); }

        public Rows Rows { get; }

        public Cell Cell(int row, int column)
        {
            while (Data.Count < row) Data.Add(new List<string>());
            var r = Data[row - 1];
            while (r.Count < column) r.Add(string.Empty);
            return new Cell(r, column - 1);
        }

        /// <summary>The text of a cell, Nothing when the cell does not exist.</summary>
        public string TextAt(int row, int column)
        {
            return row <= Data.Count && column <= Data[row - 1].Count ? Data[row - 1][column - 1] : null;
        }
    }

    public class Rows
    {
        private readonly Table _table;

        internal Rows(Table table) { _table = table; }

        public int Count { get { return _table.Data.Count; } }

        public Row this[int index] { get { return new Row(_table, _table.Data[index - 1]); } }

        /// <summary>Adds an empty row before the given one, or at the end.</summary>
        public Row Add(object beforeRow = null)
        {
            var cells = new List<string>();
            if (beforeRow is Row before) _table.Data.Insert(_table.Data.IndexOf(before.CellTexts), cells);
            else _table.Data.Add(cells);
            return new Row(_table, cells);
        }
    }

    public class Row
    {
        private readonly Table _table;
        internal readonly List<string> CellTexts;

        internal Row(Table table, List<string> cells) { _table = table; CellTexts = cells; }

        public int CellsCount { get { return CellTexts.Count; } }

        public void Delete() { _table.Data.Remove(CellTexts); }

        /// <summary>Empties every cell of the row.</summary>
        public void ClearCells()
        {
            for (int i = 0; i < CellTexts.Count; i++) CellTexts[i] = string.Empty;
        }
    }

    public class Cell
    {
        internal Cell(List<string> row, int index) { Range = new CellRange(row, index); }

        public CellRange Range { get; }
    }

    /// <summary>The text of one cell.</summary>
    public class CellRange
    {
        private readonly List<string> _row;
        private readonly int _index;

        internal CellRange(List<string> row, int index) { _row = row; _index = index; }

        public string Text
        {
            get { return _row[_index]; }
            set { _row[_index] = value ?? string.Empty; }
        }
    }
}
