// Stands in for NetOffice.ExcelApi.Workbooks and Workbook of the Excel automation server.
using System.Collections;
using System.Collections.Generic;

namespace NetOffice.ExcelApi
{
    /// <summary>The workbooks of a session.</summary>
    public class Workbooks : IEnumerable<Workbook>
    {
        private readonly List<Workbook> _items = new List<Workbook>();
        private readonly Application _application;

        internal Workbooks(Application application) { _application = application; }

        public int Count { get { return _items.Count; } }
        public Workbook this[int index] { get { return _items[index - 1]; } }

        /// <summary>A new workbook with the three sheets a French Excel gives it (Feuil1 to Feuil3).</summary>
        public Workbook Add()
        {
            var wb = new Workbook(_application, null);
            for (int i = 1; i <= 3; i++) wb.Worksheets.Append("Feuil" + i);
            _items.Add(wb);
            return wb;
        }

        /// <summary>Opens a workbook file. The file's content is not read: its sheets appear as they are named.</summary>
        public Workbook Open(string fileName)
        {
            var wb = new Workbook(_application, fileName);
            _items.Add(wb);
            return wb;
        }

        public IEnumerator<Workbook> GetEnumerator() { return _items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>A workbook: its sheets, where it was saved and whether it was closed.</summary>
    public class Workbook
    {
        private readonly List<string> _savedAs = new List<string>();

        internal Workbook(Application application, string openedFrom)
        {
            Application = application;
            OpenedFrom = openedFrom;
            Worksheets = new Sheets(this);
        }

        public Application Application { get; }
        /// <summary>The file the workbook was opened from, Nothing for a new one.</summary>
        public string OpenedFrom { get; }
        public Sheets Worksheets { get; }
        /// <summary>Every path the workbook was saved to, in order.</summary>
        public IReadOnlyList<string> SavedAs { get { return _savedAs; } }
        public bool Closed { get; private set; }

        public void SaveAs(object filename = null, object fileFormat = null)
        {
            _savedAs.Add(System.Convert.ToString(filename));
        }

        /// <summary>Saves where the workbook was last saved to, or else opened from (recorded in SavedAs).</summary>
        public void Save() { _savedAs.Add(_savedAs.Count > 0 ? _savedAs[_savedAs.Count - 1] : OpenedFrom); }

        public void Close(object SaveChanges = null) { Closed = true; }
    }
}
