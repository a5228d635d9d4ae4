// Replacement for Excel's interop assembly: Range, a block of cells; values read and written as Excel's Value does.
using System;
using System.Globalization;
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
    public class Range
    {
        private readonly IXLWorksheet _ws;
        private readonly int _row1, _col1, _row2, _col2;
        private readonly bool _rows;

        internal Range(IXLWorksheet ws, int row1, int col1, int row2, int col2, bool rows)
        {
            _ws = ws; _row1 = row1; _col1 = col1; _row2 = row2; _col2 = col2; _rows = rows;
        }

        /// <summary>Cells in the range, or rows for a Rows range.</summary>
        public int Count
        {
            get { long rows = _row2 - _row1 + 1; return (int)(_rows ? rows : rows * (_col2 - _col1 + 1)); }
        }

        /// <summary>The cell at a 1-based offset from the range's top left; the column may be a letter.
        /// Assigning sets its Value.</summary>
        public dynamic this[object RowIndex, object ColumnIndex]
        {
            get { return CellAt(RowIndex, ColumnIndex); }
            set { CellAt(RowIndex, ColumnIndex).Value = value; }
        }

        private Range CellAt(object rowIndex, object columnIndex)
        {
            int r = _row1 + Convert.ToInt32(rowIndex) - 1;
            int c = columnIndex is string ? _col1 + XLHelper.GetColumnNumberFromLetter((string)columnIndex) - 1
                                          : _col1 + Convert.ToInt32(columnIndex) - 1;
            return new Range(_ws, r, c, r, c, false);
        }

        /// <summary>The top-left cell's value (null when empty, double, string, bool or DateTime); setting fills the
        /// range, reading text as Excel reads typed input (numbers, TRUE/FALSE, "=" formulas).</summary>
        public dynamic Value
        {
            get
            {
                IXLCell cell = _ws.Cell(_row1, _col1);
                XLCellValue v = cell.HasFormula ? cell.CachedValue : cell.Value;
                switch (v.Type)
                {
                    case XLDataType.Blank: return null;
                    case XLDataType.Number: return v.GetNumber();
                    case XLDataType.Boolean: return v.GetBoolean();
                    case XLDataType.DateTime: return v.GetDateTime();
                    case XLDataType.Text: return v.GetText();
                    default: return v.ToString(CultureInfo.InvariantCulture);
                }
            }
            set
            {
                IXLRange range = _ws.Range(_row1, _col1, _row2, _col2);
                object o = value;
                string s = o as string;
                if (s != null && s.StartsWith("=") && s.Length > 1) { range.FormulaA1 = s.Substring(1); return; }
                range.Value = ToCellValue(o);
            }
        }

        private static XLCellValue ToCellValue(object o)
        {
            if (o == null) return Blank.Value;
            string s = o as string;
            if (s != null)
            {
                double d; bool b;
                if (bool.TryParse(s, out b)) return b;
                if (double.TryParse(s, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.CurrentCulture, out d)) return d;
                return s;
            }
            if (o is bool) return (bool)o;
            if (o is DateTime) return (DateTime)o;
            if (o is IConvertible)
            {
                try { return Convert.ToDouble(o, CultureInfo.InvariantCulture); } catch (Exception) { }
            }
            return o.ToString();
        }
    }
}
