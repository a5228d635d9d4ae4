// Replacement for Excel's interop assembly: Workbooks, the open workbooks of an Application.
using System.Collections.Generic;
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
    public class Workbooks
    {
        private readonly Application _app;
        private readonly List<Workbook> _books = new List<Workbook>();

        internal Workbooks(Application app) { _app = app; }

        public int Count { get { return _books.Count; } }

        /// <summary>
        /// UpdateLinks and ReadOnly are ignored in this stub, unlike Excel, which honours ReadOnly,
        /// so a later Save here still writes the file.
        /// </summary>
        public Workbook Open(string Filename, object UpdateLinks = null, object ReadOnly = null)
        {
            var book = new Workbook(_app, new XLWorkbook(Filename), Filename);
            _books.Add(book);
            return book;
        }

        /// <summary>A new workbook with one sheet, "Sheet1".</summary>
        public Workbook Add(object Template = null)
        {
            var xl = new XLWorkbook();
            xl.Worksheets.Add("Sheet1");
            var book = new Workbook(_app, xl, null);
            _books.Add(book);
            return book;
        }

        public void Close()
        {
            foreach (Workbook b in _books.ToArray()) b.Close();
        }

        internal void Remove(Workbook book) { _books.Remove(book); }
    }
}
