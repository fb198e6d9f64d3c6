// Stands in for NetOffice.WordApi.Application and Documents, the Word automation server (a host program).
using System;
using System.Collections;
using System.Collections.Generic;

namespace NetOffice.WordApi
{
    /// <summary>
    /// A Word session held in memory: it keeps the documents it was asked to create or open and all that
    /// was done to them. Every session started is kept in <see cref="Instances"/>, so a run or a test can
    /// read what Word was told.
    /// </summary>
    public class Application : IDisposable
    {
        private static readonly List<Application> _instances = new List<Application>();

        public Application()
        {
            Documents = new Documents(this);
            lock (_instances) _instances.Add(this);
        }

        /// <summary>The sessions started so far, oldest first.</summary>
        public static IReadOnlyList<Application> Instances
        {
            get { lock (_instances) return _instances.ToArray(); }
        }

        public bool Visible { get; set; }
        /// <summary>The printer Word prints on (set by the program, recorded only).</summary>
        public string ActivePrinter { get; set; }
        public Documents Documents { get; }
        /// <summary>Print jobs still spooling: this stand-in prints at once, so always 0.</summary>
        public int BackgroundPrintingStatus { get { return 0; } }
        public bool Quitted { get; private set; }
        public bool Disposed { get; private set; }

        public void Quit(object saveChanges = null) { Quitted = true; }

        public void Dispose() { Disposed = true; }
    }

    /// <summary>The documents of a session.</summary>
    public class Documents : IEnumerable<Document>
    {
        private readonly List<Document> _items = new List<Document>();
        private readonly Application _application;

        internal Documents(Application application) { _application = application; }

        public int Count { get { return _items.Count; } }
        public Document this[int index] { get { return _items[index - 1]; } }

        public Document Add()
        {
            var d = new Document(_application, null);
            _items.Add(d);
            return d;
        }

        /// <summary>Opens a document file. The file's content is not read: its fields, bookmarks and tables appear as they are named.</summary>
        public Document Open(object fileName, object confirmConversions = null, object readOnly = null)
        {
            var d = new Document(_application, Convert.ToString(fileName));
            _items.Add(d);
            return d;
        }

        public IEnumerator<Document> GetEnumerator() { return _items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}
