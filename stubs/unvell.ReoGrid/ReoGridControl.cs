// Replacement for ReoGrid: ReoGridControl, worksheets shown one at a time on a DataGridView with sheet tabs
// below; saved and loaded as Excel 2007 (.xlsx) workbooks through ClosedXML.
using System;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using ClosedXML.Excel;
using unvell.ReoGrid.CellTypes;
using unvell.ReoGrid.IO;

namespace unvell.ReoGrid
{
    public class ReoGridControl : UserControl
    {
        private readonly DataGridView _grid = new DataGridView();
        private readonly TabControl _tabs = new TabControl();
        private Worksheet _current;
        private bool _updating;

        public ReoGridControl()
        {
            _grid.Dock = DockStyle.Fill;
            _grid.AllowUserToAddRows = false;
            _grid.AllowUserToDeleteRows = false;
            _grid.RowHeadersWidth = 50;
            _tabs.Dock = DockStyle.Bottom;
            _tabs.Height = 24;
            Controls.Add(_grid);
            Controls.Add(_tabs);
            _grid.CellBeginEdit += (s, e) => { if (_current.Cells[e.RowIndex, e.ColumnIndex].IsReadOnly) e.Cancel = true; };
            _grid.CellValueChanged += Grid_CellValueChanged;
            _grid.DataError += (s, e) => { e.ThrowException = false; };
            _grid.KeyDown += Grid_KeyDown;
            _tabs.SelectedIndexChanged += (s, e) =>
            {
                if (!_updating && _tabs.SelectedIndex >= 0) CurrentWorksheet = Worksheets[_tabs.SelectedIndex];
            };
            AddWorksheet(CreateWorksheet("Sheet1"));
            _current = Worksheets[0];
            ShowSheet();
        }

        public WorksheetCollection Worksheets { get; } = new WorksheetCollection();

        public event EventHandler CurrentWorksheetChanged;

        public Worksheet CurrentWorksheet
        {
            get { return _current; }
            set
            {
                if (value == null || value == _current) return;
                _current = value;
                ShowSheet();
                if (CurrentWorksheetChanged != null) CurrentWorksheetChanged(this, EventArgs.Empty);
            }
        }

        // Designer settings.
        public ContextMenuStrip ColumnHeaderContextMenuStrip { get; set; }
        /// <summary>
        /// These two menus, like ColumnHeaderContextMenuStrip above, are only stored and never
        /// shown, unlike ReoGrid, which opens them on a right-click of its headers.
        /// </summary>
        public ContextMenuStrip LeadHeaderContextMenuStrip { get; set; }
        public ContextMenuStrip RowHeaderContextMenuStrip { get; set; }
        public string Script { get; set; }
        public ContextMenuStrip SheetTabContextMenuStrip { get { return _tabs.ContextMenuStrip; } set { _tabs.ContextMenuStrip = value; } }
        /// <summary>
        /// SheetTabNewButtonVisible, SheetTabWidth and ShowScrollEndSpacing are only stored: no
        /// new-sheet button is drawn, and the tab strip and scroll area ignore them, unlike
        /// ReoGrid.
        /// </summary>
        public bool SheetTabNewButtonVisible { get; set; }
        public bool SheetTabVisible { get { return _tabs.Visible; } set { _tabs.Visible = value; } }
        public int SheetTabWidth { get; set; }
        public bool ShowScrollEndSpacing { get; set; }

        public Worksheet CreateWorksheet(string name) { return new Worksheet(name); }

        public void AddWorksheet(Worksheet sheet)
        {
            sheet.Owner = this;
            Worksheets.List.Add(sheet);
            ShowTabs();
        }

        /// <summary>Copies sheet number index (0-based) with its headers and cells, inserted at insertIndex.</summary>
        public Worksheet CopyWorksheet(int index, int insertIndex, string newName)
        {
            Worksheet copy = Worksheets[index].Copy(newName);
            copy.Owner = this;
            Worksheets.List.Insert(Math.Min(insertIndex, Worksheets.List.Count), copy);
            ShowTabs();
            return copy;
        }

        // ---- files ----

        /// <summary>Writes every sheet's data (text, numbers, true/false) to an .xlsx workbook, hidden columns hidden.</summary>
        public void Save(string path, FileFormat format)
        {
            // The format argument is not read, and only cell data and hidden columns are written.
            // Widths, text colours, number formats and dropdowns are lost, whereas ReoGrid's own
            // Excel output keeps cell styles and formats.
            using (var book = new XLWorkbook())
            {
                foreach (Worksheet sheet in Worksheets)
                {
                    IXLWorksheet ws = book.Worksheets.Add(sheet.Name);
                    foreach (Cell c in sheet.CellMap.Values)
                    {
                        if (c.Data == null) continue;
                        IXLCell xc = ws.Cell(c.Row + 1, c.Column + 1);
                        object d = c.Data;
                        if (d is string) xc.Value = (string)d;
                        else if (d is bool) xc.Value = (bool)d;
                        else if (d is DateTime) xc.Value = (DateTime)d;
                        else if (d is IConvertible && !(d is char)) xc.Value = Convert.ToDouble(d, CultureInfo.InvariantCulture);
                        else xc.Value = Convert.ToString(d, CultureInfo.InvariantCulture);
                    }
                    for (int i = 0; i < sheet.ColumnHeaders.List.Count; i++)
                        if (!sheet.ColumnHeaders.List[i].IsVisible) ws.Column(i + 1).Hide();
                }
                // Saved through a stream: callers use their own extension (.T59) for the workbook.
                using (var file = System.IO.File.Create(path)) book.SaveAs(file);
            }
        }

        /// <summary>Replaces the sheets with those of an .xlsx workbook: text as strings, numbers as doubles.</summary>
        public void Load(string path, FileFormat format)
        {
            // Likewise only values and hidden columns come back, and the format argument is
            // unread. No widths, colours, number formats or dropdowns are restored, unlike
            // ReoGrid's Excel loading.
            using (var file = System.IO.File.OpenRead(path))
            using (var book = new XLWorkbook(file))
            {
                Worksheets.List.Clear();
                foreach (IXLWorksheet ws in book.Worksheets)
                {
                    Worksheet sheet = CreateWorksheet(ws.Name);
                    foreach (IXLCell xc in ws.CellsUsed())
                    {
                        XLCellValue v = xc.Value;
                        object d;
                        switch (v.Type)
                        {
                            case XLDataType.Blank: continue;
                            case XLDataType.Number: d = v.GetNumber(); break;
                            case XLDataType.Boolean: d = v.GetBoolean(); break;
                            case XLDataType.DateTime: d = v.GetDateTime(); break;
                            case XLDataType.Text: d = v.GetText(); break;
                            default: d = v.ToString(CultureInfo.InvariantCulture); break;
                        }
                        sheet[xc.Address.RowNumber - 1, xc.Address.ColumnNumber - 1] = d;
                    }
                    foreach (IXLColumn col in ws.ColumnsUsed().Where(c => c.IsHidden))
                        sheet.ColumnHeaders[col.ColumnNumber() - 1].IsVisible = false;
                    AddWorksheet(sheet);
                }
            }
            if (Worksheets.List.Count == 0) AddWorksheet(CreateWorksheet("Sheet1"));
            _current = Worksheets[0];
            ShowSheet();
        }

        // ---- view ----

        internal void OnStructureChanged(Worksheet sheet)
        {
            if (sheet == _current) ShowSheet(); else ShowTabs();
        }

        internal void OnCellChanged(Cell cell)
        {
            if (cell.Worksheet != _current || _updating || cell.Row >= _grid.RowCount || cell.Column >= _grid.ColumnCount) return;
            _updating = true;
            try
            {
                // The grid cell is kept while its kind fits (it may be the one being edited); else its row is made anew.
                DataGridViewCell g = _grid.Rows[cell.Row].Cells[cell.Column];
                var drop = cell.Body as DropdownListCell;
                if ((drop != null) != (g is DataGridViewComboBoxCell))
                {
                    _grid.Rows.RemoveAt(cell.Row);
                    _grid.Rows.Insert(cell.Row, MakeRow(_current, cell.Row));
                    return;
                }
                if (drop != null) FillItems((DataGridViewComboBoxCell)g, drop, cell.DisplayText);
                g.Value = cell.DisplayText;
                g.Style.ForeColor = cell.Style.TextColor;
            }
            finally { _updating = false; }
        }

        private void ShowTabs()
        {
            bool was = _updating;
            _updating = true;
            try
            {
                _tabs.TabPages.Clear();
                foreach (Worksheet w in Worksheets) _tabs.TabPages.Add(w.Name);
                if (_current != null) _tabs.SelectedIndex = Worksheets.List.IndexOf(_current);
            }
            finally { _updating = was; }
        }

        private void ShowSheet()
        {
            if (_updating) return;
            _updating = true;
            try
            {
                ShowTabs();
                Worksheet s = _current;
                _grid.Rows.Clear();
                _grid.ColumnCount = s.ColumnCount;
                for (int c = 0; c < s.ColumnCount; c++)
                {
                    ColumnHeader h = s.ColumnHeaders[c];
                    DataGridViewColumn col = _grid.Columns[c];
                    col.HeaderText = h.Text;
                    col.Width = Math.Max(10, h.Width);
                    col.Visible = h.IsVisible;
                    col.SortMode = s.FilterColumns.HasValue && c >= s.FilterColumns.Value.Col && c <= s.FilterColumns.Value.EndCol
                        ? DataGridViewColumnSortMode.Automatic : DataGridViewColumnSortMode.NotSortable;
                }
                for (int r = 0; r < s.RowCount; r++) _grid.Rows.Add(MakeRow(s, r));
            }
            finally { _updating = false; }
        }


        // Rows are built whole: a cell put into a shown row's Cells is added, not swapped, under Mono.
        private DataGridViewRow MakeRow(Worksheet s, int r)
        {
            var row = new DataGridViewRow();
            for (int c = 0; c < s.ColumnCount; c++)
            {
                Cell cell;
                s.CellMap.TryGetValue(Worksheet.Key(r, c), out cell);
                var drop = cell == null ? null : cell.Body as DropdownListCell;
                DataGridViewCell g;
                if (drop != null)
                {
                    var combo = new DataGridViewComboBoxCell();
                    FillItems(combo, drop, cell.DisplayText);
                    g = combo;
                }
                else g = new DataGridViewTextBoxCell();
                if (cell != null)
                {
                    g.Value = cell.DisplayText;
                    g.Style.ForeColor = cell.Style.TextColor;
                }
                row.Cells.Add(g);
            }
            return row;
        }

        private static void FillItems(DataGridViewComboBoxCell combo, DropdownListCell drop, string current)
        {
            combo.Items.Clear();
            foreach (object item in drop.Items) combo.Items.Add(Convert.ToString(item));
            if (!combo.Items.Contains(current)) combo.Items.Add(current);
        }

        private void Grid_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            if (_updating || e.RowIndex < 0 || e.ColumnIndex < 0) return;
            _current.UserEdit(e.RowIndex, e.ColumnIndex, _grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value);
        }

        private void Grid_KeyDown(object sender, KeyEventArgs e)
        {
            if (!(e.Control && e.KeyCode == Keys.V) || _grid.SelectedCells.Count == 0) return;
            var cells = _grid.SelectedCells.Cast<DataGridViewCell>().ToList();
            var range = new RangePosition(cells.Min(c => c.RowIndex), cells.Min(c => c.ColumnIndex),
                                          cells.Max(c => c.RowIndex), cells.Max(c => c.ColumnIndex));
            _current.UserPaste(range, Clipboard.GetText());
            e.Handled = true;
        }
    }
}
