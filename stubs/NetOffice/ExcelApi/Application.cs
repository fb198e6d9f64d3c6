// Stands in for NetOffice.ExcelApi.Application, the Excel automation server (a host program).
using System;
using System.Collections.Generic;
using NetOffice.ExcelApi.Enums;

namespace NetOffice.ExcelApi
{
    /// <summary>
    /// An Excel session held in memory: it keeps the workbooks it was asked to create or open and all
    /// that was written to them. Every session started is kept in <see cref="Instances"/>, so a run or a
    /// test can read what Excel was told.
    /// </summary>
    public class Application : IDisposable
    {
        private static readonly List<Application> _instances = new List<Application>();

        public Application()
        {
            Workbooks = new Workbooks(this);
            lock (_instances) _instances.Add(this);
        }

        /// <summary>The sessions started so far, oldest first.</summary>
        public static IReadOnlyList<Application> Instances
        {
            get { lock (_instances) return _instances.ToArray(); }
        }

        public bool Visible { get; set; }
        public bool DisplayAlerts { get; set; } = true;
        public XlCalculation Calculation { get; set; } = XlCalculation.xlCalculationAutomatic;
        public Workbooks Workbooks { get; }
        public Worksheet ActiveSheet { get; internal set; }

        /// <summary>The columns of the active sheet.</summary>
        public Range Columns
        {
            get { return new Range(ActiveSheet, 1, 1, Range.MaxRows, Range.MaxColumns, RangeCount.Columns); }
        }

        public void CalculateFull() { }

        public void Quit() { }

        public void Dispose() { }
    }
}
