// Replacement for Excel's interop assembly: Workbook, one workbook held in ClosedXML.
using System;
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
    public class Workbook
    {
        private XLWorkbook _book;
        private string _path;

        internal Workbook(Application app, XLWorkbook book, string path)
        {
            Application = app;
            _book = book;
            _path = path;
            Worksheets = new Sheets(this, book);
        }

        public Application Application { get; private set; }

        public Sheets Worksheets { get; private set; }

        public string FullName { get { return _path; } }

        public void Save()
        {
            // A workbook that was never saved throws in this stub, unlike Excel, which saves it
            // under a default name in the current folder.
            if (_path == null) throw new InvalidOperationException("The workbook has never been saved: use SaveAs.");
            _book.Save();
        }

        public void SaveAs(object Filename)
        {
            _path = Convert.ToString(Filename);
            _book.SaveAs(_path);
        }

        /// <summary>Closes without saving unless SaveChanges is true.</summary>
        public void Close(object SaveChanges = null)
        {
            if (SaveChanges is bool && (bool)SaveChanges) Save();
            if (_book != null) _book.Dispose();
            _book = null;
            Application.Workbooks.Remove(this);
        }
    }
}
