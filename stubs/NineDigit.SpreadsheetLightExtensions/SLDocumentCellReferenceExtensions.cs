// Replacement for the NineDigit SpreadsheetLight extensions: SLDocument writes at a CellReference.
using NineDigit.SpreadsheetLightExtensions;

namespace SpreadsheetLight
{
    public static class SLDocumentCellReferenceExtensions
    {
        public static bool SetCellValue(this SLDocument doc, CellReference cell, string value)
        {
            return doc.SetCellValue(cell.Row, cell.Column, value);
        }

        public static bool SetCellValueNumeric(this SLDocument doc, CellReference cell, string value)
        {
            return doc.SetCellValueNumeric(cell.Row, cell.Column, value);
        }
    }
}
