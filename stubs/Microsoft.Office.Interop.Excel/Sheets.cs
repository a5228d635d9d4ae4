// Replacement for Excel's interop assembly: Sheets, a workbook's worksheets by name or 1-based number.
using System;
using System.Collections.Generic;
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
    public class Sheets
    {
        private readonly Workbook _owner;
        private readonly XLWorkbook _book;
        private readonly Dictionary<IXLWorksheet, Worksheet> _wrapped = new Dictionary<IXLWorksheet, Worksheet>();

        internal Sheets(Workbook owner, XLWorkbook book) { _owner = owner; _book = book; }

        public int Count { get { return _book.Worksheets.Count; } }

        /// <summary>Late-bound as in COM interop; a name or number that is not there throws.</summary>
        public dynamic this[object Index]
        {
            get
            {
                IXLWorksheet ws = Index is string ? _book.Worksheet((string)Index) : _book.Worksheet(Convert.ToInt32(Index));
                Worksheet w;
                if (!_wrapped.TryGetValue(ws, out w)) _wrapped[ws] = w = new Worksheet(_owner, ws);
                return w;
            }
        }
    }
}
