// Replacement for ReoGrid: Worksheet, a named grid of cells with column headers, formats and edit events.
using System;
using System.Collections.Generic;
using System.Linq;
using unvell.ReoGrid.CellTypes;
using unvell.ReoGrid.Data;
using unvell.ReoGrid.DataFormat;
using unvell.ReoGrid.Events;

namespace unvell.ReoGrid
{
    public class Worksheet
    {
        internal readonly Dictionary<long, Cell> CellMap = new Dictionary<long, Cell>();
        private int _rowCount = 200, _columnCount = 100;
        internal ReoGridControl Owner;

        internal Worksheet(string name)
        {
            Name = name;
            Cells = new CellCollection(this);
        }

        public string Name
        {
            get { return _name; }
            set { _name = value; if (Owner != null) Owner.OnStructureChanged(this); }
        }
        private string _name;

        public int RowCount
        {
            get { return _rowCount; }
            set { _rowCount = Math.Max(1, value); if (Owner != null) Owner.OnStructureChanged(this); }
        }

        public int ColumnCount
        {
            get { return _columnCount; }
            set { _columnCount = Math.Max(1, value); if (Owner != null) Owner.OnStructureChanged(this); }
        }

        public ColumnHeaderCollection ColumnHeaders { get; } = new ColumnHeaderCollection();

        public CellCollection Cells { get; private set; }

        /// <summary>
        /// Only stored and copied in this stub, which has no autofill; ReoGrid uses it when a user
        /// drags a selection to fill a series.
        /// </summary>
        public bool UseAutoFillSerial { get; set; } = true;

        /// <summary>The cell's data (null when empty); assigning a DropdownListCell sets the cell's body instead.
        /// Setting data raises CellDataChanged.</summary>
        public object this[int row, int col]
        {
            get { Cell c; return CellMap.TryGetValue(Key(row, col), out c) ? c.Data : null; }
            set
            {
                Cell c = CreateAndGetCell(row, col);
                if (value is DropdownListCell) { c.Body = value; return; }
                c.Data = value;
                if (CellDataChanged != null) CellDataChanged(this, new CellEventArgs(c));
            }
        }

        public event EventHandler<BeforeRangeOperationEventArgs> BeforePaste;
        public event EventHandler<CellEventArgs> CellDataChanged;
        public event EventHandler<CellAfterEditEventArgs> AfterCellEdit;
        /// <summary>
        /// Never raised in this stub, which has no dragging of ranges; ReoGrid raises it before a
        /// user moves or copies a selection.
        /// </summary>
        public event EventHandler<BeforeCopyOrMoveRangeEventArgs> BeforeRangeMove;

        public void HideColumns(int col, int count)
        {
            for (int i = col; i < col + count; i++) ColumnHeaders[i].IsVisible = false;
            if (Owner != null) Owner.OnStructureChanged(this);
        }

        public void SetColumnsWidth(int col, int count, int width)
        {
            for (int i = col; i < col + count; i++) ColumnHeaders[i].Width = width;
            if (Owner != null) Owner.OnStructureChanged(this);
        }

        /// <summary>Columns from startColumn to endColumn under titleRows header rows can be filtered
        /// (the grid's column sorting stands for it).</summary>
        public void CreateColumnFilter(int startColumn, int endColumn, int titleRows, AutoColumnFilterUI columnFilterUI)
        {
            FilterColumns = new RangePosition(titleRows, startColumn, RowCount - 1, endColumn);
            if (Owner != null) Owner.OnStructureChanged(this);
        }
        internal RangePosition? FilterColumns;

        /// <summary>Sets a number format on an A1-style range such as "J1:J20".</summary>
        public void SetRangeDataFormat(string addressOrName, CellDataFormatFlag format, object dataFormatArgs)
        {
            // Only A1 addresses are parsed here; a defined range name, which ReoGrid also accepts,
            // is not looked up.
            RangePosition r = ParseRange(addressOrName);
            var args = dataFormatArgs as NumberDataFormatter.NumberFormatArgs ?? new NumberDataFormatter.NumberFormatArgs();
            for (int row = r.Row; row <= r.EndRow; row++)
                for (int col = r.Col; col <= r.EndCol; col++)
                {
                    Cell c = CreateAndGetCell(row, col);
                    c.NumberFormat = args;
                    OnCellChanged(c);
                }
        }

        internal static RangePosition ParseRange(string address)
        {
            string[] parts = address.Split(':');
            int r1, c1, r2, c2;
            ParseCell(parts[0], out r1, out c1);
            if (parts.Length > 1) ParseCell(parts[1], out r2, out c2); else { r2 = r1; c2 = c1; }
            return new RangePosition(r1, c1, r2, c2);
        }

        private static void ParseCell(string a1, out int row, out int col)
        {
            string letters = new string(a1.TakeWhile(char.IsLetter).ToArray()).ToUpperInvariant();
            col = letters.Aggregate(0, (n, ch) => n * 26 + (ch - 'A' + 1)) - 1;
            row = int.Parse(a1.Substring(letters.Length)) - 1;
        }

        internal static long Key(int row, int col) { return ((long)row << 20) | (uint)col; }

        internal Cell CreateAndGetCell(int row, int col)
        {
            Cell c;
            if (!CellMap.TryGetValue(Key(row, col), out c))
            {
                CellMap[Key(row, col)] = c = new Cell(this, row, col);
                if (row >= _rowCount) RowCount = row + 1;
                if (col >= _columnCount) ColumnCount = col + 1;
            }
            return c;
        }

        internal void OnCellChanged(Cell cell) { if (Owner != null) Owner.OnCellChanged(cell); }

        /// <summary>A user's edit: AfterCellEdit may change the data, which is then stored and CellDataChanged raised.
        /// A pick from a dropdown cell's list is no text edit: it is stored without AfterCellEdit.</summary>
        internal void UserEdit(int row, int col, object newData)
        {
            Cell cell = CreateAndGetCell(row, col);
            var args = new CellAfterEditEventArgs(cell, newData);
            if (AfterCellEdit != null && !(cell.Body is DropdownListCell)) AfterCellEdit(this, args);
            cell.Data = args.NewData;
            if (CellDataChanged != null) CellDataChanged(this, new CellEventArgs(cell));
        }

        /// <summary>A user's paste of tab-separated text at a range; BeforePaste may cancel it.</summary>
        internal void UserPaste(RangePosition range, string text)
        {
            var args = new BeforeRangeOperationEventArgs(range);
            if (BeforePaste != null) BeforePaste(this, args);
            if (args.IsCancelled || text == null) return;
            string[] lines = text.TrimEnd('\r', '\n').Split(new[] { "\r\n", "\n" }, StringSplitOptions.None);
            for (int i = 0; i < lines.Length; i++)
            {
                string[] values = lines[i].Split('\t');
                for (int j = 0; j < values.Length; j++)
                {
                    Cell c = CreateAndGetCell(range.Row + i, range.Col + j);
                    if (c.IsReadOnly) continue;
                    c.Data = values[j];
                    if (CellDataChanged != null) CellDataChanged(this, new CellEventArgs(c));
                }
            }
        }

        internal Worksheet Copy(string newName)
        {
            var copy = new Worksheet(newName) { _rowCount = _rowCount, _columnCount = _columnCount, UseAutoFillSerial = UseAutoFillSerial };
            for (int i = 0; i < ColumnHeaders.List.Count; i++) copy.ColumnHeaders.List.Add(ColumnHeaders.List[i].Clone(i));
            foreach (var kv in CellMap) copy.CellMap[kv.Key] = kv.Value.CopyTo(copy);
            return copy;
        }
    }
}
