// Replacement for ReoGrid: Cell, one cell of a worksheet (data, body, read-only flag, style).
using System;
using unvell.ReoGrid.DataFormat;

namespace unvell.ReoGrid
{
    public class Cell
    {
        internal Cell(Worksheet sheet, int row, int column) { Worksheet = sheet; Row = row; Column = column; }

        public Worksheet Worksheet { get; private set; }
        public int Row { get; private set; }
        public int Column { get; private set; }

        public object Data
        {
            get { return _data; }
            set { _data = value; Worksheet.OnCellChanged(this); }
        }
        internal object _data;

        /// <summary>A cell type such as a DropdownListCell, or null for a plain cell.</summary>
        public object Body
        {
            get { return _body; }
            set { _body = value; Worksheet.OnCellChanged(this); }
        }
        private object _body;

        public bool IsReadOnly
        {
            get { return _readOnly; }
            set { _readOnly = value; Worksheet.OnCellChanged(this); }
        }
        private bool _readOnly;

        public bool IsVisible { get { return Worksheet.ColumnHeaders[Column].IsVisible; } }

        /// <summary>
        /// Only a text colour is kept in this stub's style, unlike ReoGrid's cell style, which also
        /// carries fonts, back colour and alignment.
        /// </summary>
        public CellStyle Style { get; } = new CellStyle();

        internal NumberDataFormatter.NumberFormatArgs NumberFormat;

        public string DisplayText
        {
            get { return NumberFormat != null ? NumberFormat.Format(_data) : Convert.ToString(_data); }
        }

        internal Cell CopyTo(Worksheet sheet)
        {
            var c = new Cell(sheet, Row, Column) { _data = _data, _body = _body, _readOnly = _readOnly, NumberFormat = NumberFormat };
            c.Style.TextColor = Style.TextColor;
            return c;
        }
    }
}
