// Replacement for SpreadsheetLight: SLTable, a table over a cell range, inserted with SLDocument.InsertTable.
using ClosedXML.Excel;

namespace SpreadsheetLight
{
    public class SLTable
    {
        internal int StartRowIndex, StartColumnIndex, EndRowIndex, EndColumnIndex;
        internal XLTableTheme Theme = XLTableTheme.TableStyleMedium2;

        internal SLTable(int startRow, int startColumn, int endRow, int endColumn)
        {
            StartRowIndex = startRow; StartColumnIndex = startColumn; EndRowIndex = endRow; EndColumnIndex = endColumn;
        }

        public bool HasFirstColumnStyled { get; set; }

        public void SetTableStyle(SLTableStyleTypeValues TableStyle)
        {
            if (TableStyle == SLTableStyleTypeValues.Light21) Theme = XLTableTheme.TableStyleLight21;
        }
    }
}
