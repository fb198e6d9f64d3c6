// Stands in for NetOffice.WordApi.Document, FormFields/FormField, Bookmarks/Bookmark, Shapes/Shape,
// PageSetup and Paragraphs/Paragraph of the Word automation server.
using System;
using System.Collections.Generic;

namespace NetOffice.WordApi
{
    /// <summary>
    /// A Word document: the form fields and bookmarks filled, the tables, the shapes shown or hidden, the
    /// paragraphs written, where it was saved and how many copies were printed. A document opened from a
    /// template shows each field, bookmark or shape as it is named, since the file is not read.
    /// </summary>
    public class Document
    {
        private readonly List<string> _savedAs = new List<string>();
        private readonly List<int> _printOuts = new List<int>();

        internal Document(Application application, string openedFrom)
        {
            Application = application;
            OpenedFrom = openedFrom;
        }

        public Application Application { get; }
        /// <summary>The file the document was opened from, Nothing for a new one.</summary>
        public string OpenedFrom { get; }
        public FormFields FormFields { get; } = new FormFields();
        public Bookmarks Bookmarks { get; } = new Bookmarks();
        public Shapes Shapes { get; } = new Shapes();
        public PageSetup PageSetup { get; } = new PageSetup();
        public Paragraphs Paragraphs { get; } = new Paragraphs();
        /// <summary>Every path the document was saved to, in order.</summary>
        public IReadOnlyList<string> SavedAs { get { return _savedAs; } }
        /// <summary>The copies asked for by each print, in order.</summary>
        public IReadOnlyList<int> PrintOuts { get { return _printOuts; } }
        public bool Active { get; private set; }
        public bool Closed { get; private set; }

        public void Activate() { Active = true; }

        public void SaveAs(object fileName) { _savedAs.Add(Convert.ToString(fileName)); }

        public void PrintOut(object background = null, object append = null, object range = null, object outputFileName = null,
                             object from = null, object to = null, object item = null, object copies = null)
        {
            _printOuts.Add(copies == null ? 1 : Convert.ToInt32(copies));
        }

        public void Close(object saveChanges = null) { Closed = true; }
    }

    /// <summary>Form fields by name.</summary>
    public class FormFields : NamedItems<FormField> { }

    public class FormField
    {
        public string Result { get; set; }
    }

    /// <summary>Bookmarks by name.</summary>
    public class Bookmarks : NamedItems<Bookmark> { }

    public class Bookmark
    {
        public Range Range { get; } = new Range();
    }

    /// <summary>Shapes by position (from 1).</summary>
    public class Shapes
    {
        private readonly Dictionary<int, Shape> _items = new Dictionary<int, Shape>();

        public Shape this[object index]
        {
            get
            {
                int i = Convert.ToInt32(index);
                if (!_items.TryGetValue(i, out var s)) _items[i] = s = new Shape();
                return s;
            }
        }
    }

    public class Shape
    {
        public bool Visible { get; set; } = true;
        public void ScaleHeight(float factor, object relativeToOriginalSize = null) { }
    }

    public class PageSetup
    {
        public float HeaderDistance { get; set; }
        public float FooterDistance { get; set; }
        public float LeftMargin { get; set; }
        public float RightMargin { get; set; }
        public float TopMargin { get; set; }
        public float BottomMargin { get; set; }
    }

    /// <summary>The paragraphs written, in order.</summary>
    public class Paragraphs : List<Paragraph>
    {
        public Paragraph Add()
        {
            var p = new Paragraph();
            base.Add(p);
            return p;
        }
    }

    public class Paragraph
    {
        public Range Range { get; } = new Range();
        public object Style { get; set; }
        public object Alignment { get; set; }
        public float SpaceBefore { get; set; }
        public float SpaceAfter { get; set; }
    }

    /// <summary>Items by name, each made when first named.</summary>
    public class NamedItems<T> where T : new()
    {
        private readonly Dictionary<string, T> _items = new Dictionary<string, T>(StringComparer.OrdinalIgnoreCase);

        public T this[object name]
        {
            get
            {
                string key = Convert.ToString(name);
                if (!_items.TryGetValue(key, out var item)) _items[key] = item = new T();
                return item;
            }
        }

        public bool Exists(string name) { return _items.ContainsKey(name); }

        public IEnumerable<string> Names { get { return _items.Keys; } }
    }
}
