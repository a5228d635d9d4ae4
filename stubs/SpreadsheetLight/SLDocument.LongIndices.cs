// Replacement for SpreadsheetLight: cell values addressed by row and column numbers held in Long (VB) variables.
using System;

namespace SpreadsheetLight
{
    public partial class SLDocument
    {
        /// <summary>
        /// SpreadsheetLight's SetCellValue takes int row and column numbers; these long overloads
        /// cast both to int before passing them on.
        /// </summary>
        public bool SetCellValue(long RowIndex, long ColumnIndex, string Data) { return SetCellValue((int)RowIndex, (int)ColumnIndex, Data); }
        public bool SetCellValue(long RowIndex, long ColumnIndex, bool Data) { return SetCellValue((int)RowIndex, (int)ColumnIndex, Data); }
        public bool SetCellValue(long RowIndex, long ColumnIndex, int Data) { return SetCellValue((int)RowIndex, (int)ColumnIndex, Data); }
        public bool SetCellValue(long RowIndex, long ColumnIndex, long Data) { return SetCellValue((int)RowIndex, (int)ColumnIndex, Data); }
        public bool SetCellValue(long RowIndex, long ColumnIndex, float Data) { return SetCellValue((int)RowIndex, (int)ColumnIndex, Data); }
        public bool SetCellValue(long RowIndex, long ColumnIndex, double Data) { return SetCellValue((int)RowIndex, (int)ColumnIndex, Data); }
        public bool SetCellValue(long RowIndex, long ColumnIndex, decimal Data) { return SetCellValue((int)RowIndex, (int)ColumnIndex, Data); }
    }
}
