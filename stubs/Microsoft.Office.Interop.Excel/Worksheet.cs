// Replacement for Excel's interop assembly: Worksheet, one sheet with its Cells and Rows.
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
    public class Worksheet
    {
        private readonly IXLWorksheet _ws;

        internal Worksheet(Workbook parent, IXLWorksheet ws) { Parent = parent; _ws = ws; }

        public Workbook Parent { get; private set; }

        public string Name { get { return _ws.Name; } }

        /// <summary>The whole sheet as a range: Cells[row, column] with 1-based numbers or a column letter.</summary>
        public Range Cells { get { return new Range(_ws, 1, 1, XLHelper.MaxRowNumber, XLHelper.MaxColumnNumber, false); } }

        /// <summary>The sheet's rows: Count is the number of rows a sheet holds.</summary>
        public Range Rows { get { return new Range(_ws, 1, 1, XLHelper.MaxRowNumber, XLHelper.MaxColumnNumber, true); } }

        public void Activate() { _ws.SetTabActive(); }
    }
}
