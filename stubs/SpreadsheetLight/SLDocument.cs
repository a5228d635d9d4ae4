// Replacement for SpreadsheetLight: SLDocument, a workbook with a current worksheet, handing on to ClosedXML.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using ClosedXML.Excel;
using SpreadsheetLight.Charts;

namespace SpreadsheetLight
{
    public partial class SLDocument : IDisposable
    {
        public const string DefaultFirstSheetName = "Sheet1";

        private XLWorkbook _book;
        private IXLWorksheet _sheet;
        private string _path;
        private readonly List<SLChart> _charts = new List<SLChart>();

        public SLDocument()
        {
            _book = new XLWorkbook();
            _sheet = _book.Worksheets.Add(DefaultFirstSheetName);
        }

        public SLDocument(string SpreadsheetFileName)
        {
            _path = SpreadsheetFileName;
            if (File.Exists(SpreadsheetFileName))
            {
                _book = new XLWorkbook(SpreadsheetFileName);
                _sheet = _book.Worksheets.First();
            }
            else
            {
                _book = new XLWorkbook();
                _sheet = _book.Worksheets.Add(DefaultFirstSheetName);
            }
        }

        public SLDocument(Stream SpreadsheetStream)
        {
            _book = new XLWorkbook(SpreadsheetStream);
            _sheet = _book.Worksheets.First();
        }

        /// <summary>The charts inserted so far (ClosedXML draws none; each is noted on its sheet).</summary>
        public IList<SLChart> InsertedCharts { get { return _charts; } }

        // ---- worksheets ----

        public string GetCurrentWorksheetName() { return _sheet.Name; }

        public List<string> GetWorksheetNames() { return _book.Worksheets.Select(w => w.Name).ToList(); }

        public List<string> GetSheetNames() { return GetWorksheetNames(); }

        public bool SelectWorksheet(string WorksheetName)
        {
            IXLWorksheet ws;
            if (!_book.Worksheets.TryGetWorksheet(WorksheetName, out ws)) return false;
            _sheet = ws;
            return true;
        }

        public bool AddWorksheet(string WorksheetName)
        {
            if (_book.Worksheets.Contains(WorksheetName)) return false;
            _sheet = _book.Worksheets.Add(WorksheetName);
            return true;
        }

        public bool RenameWorksheet(string ExistingWorksheetName, string NewWorksheetName)
        {
            IXLWorksheet ws;
            if (!_book.Worksheets.TryGetWorksheet(ExistingWorksheetName, out ws)) return false;
            if (_book.Worksheets.Contains(NewWorksheetName)) return false;
            try { ws.Name = NewWorksheetName; }
            catch (ArgumentException) { return false; }   // a name a sheet cannot take (too long, [ ] * ? / \ :)
            return true;
        }

        public bool DeleteWorksheet(string WorksheetName)
        {
            IXLWorksheet ws;
            if (!_book.Worksheets.TryGetWorksheet(WorksheetName, out ws) || _book.Worksheets.Count == 1) return false;
            bool wasCurrent = ws == _sheet;
            ws.Delete();
            if (wasCurrent) _sheet = _book.Worksheets.First();
            return true;
        }

        /// <summary>Position is 1-based.</summary>
        public bool MoveWorksheet(string WorksheetName, int Position)
        {
            IXLWorksheet ws;
            if (!_book.Worksheets.TryGetWorksheet(WorksheetName, out ws)) return false;
            ws.Position = Math.Max(1, Math.Min(Position, _book.Worksheets.Count));
            return true;
        }

        // ---- values ----

        private IXLCell Cell(int row, int col) { return _sheet.Cell(row, col); }

        private IXLCell Cell(string cellReference) { return _sheet.Cell(cellReference); }

        private static void Put(IXLCell cell, XLCellValue value) { cell.Value = value; }

        /// <summary>Text beginning with "=" is taken as a formula.</summary>
        private static void PutText(IXLCell cell, string value)
        {
            if (value != null && value.Length > 1 && value[0] == '=')
                cell.FormulaA1 = value.Substring(1);
            else
                cell.Value = value ?? "";
        }

        /// <summary>
        /// These overloads always return true in this stub, whereas SpreadsheetLight returns false
        /// for a row or column index that is out of range.
        /// </summary>
        public bool SetCellValue(int RowIndex, int ColumnIndex, string Data) { PutText(Cell(RowIndex, ColumnIndex), Data); return true; }
        public bool SetCellValue(int RowIndex, int ColumnIndex, bool Data) { Put(Cell(RowIndex, ColumnIndex), Data); return true; }
        public bool SetCellValue(int RowIndex, int ColumnIndex, int Data) { Put(Cell(RowIndex, ColumnIndex), Data); return true; }
        public bool SetCellValue(int RowIndex, int ColumnIndex, long Data) { Put(Cell(RowIndex, ColumnIndex), Data); return true; }
        public bool SetCellValue(int RowIndex, int ColumnIndex, float Data) { Put(Cell(RowIndex, ColumnIndex), (double)(decimal)Data); return true; }
        public bool SetCellValue(int RowIndex, int ColumnIndex, double Data) { Put(Cell(RowIndex, ColumnIndex), Data); return true; }
        public bool SetCellValue(int RowIndex, int ColumnIndex, decimal Data) { Put(Cell(RowIndex, ColumnIndex), Data); return true; }
        public bool SetCellValue(int RowIndex, int ColumnIndex, DateTime Data) { Put(Cell(RowIndex, ColumnIndex), Data); return true; }

        public bool SetCellValue(string CellReference, string Data) { PutText(Cell(CellReference), Data); return true; }
        public bool SetCellValue(string CellReference, bool Data) { Put(Cell(CellReference), Data); return true; }
        public bool SetCellValue(string CellReference, int Data) { Put(Cell(CellReference), Data); return true; }
        public bool SetCellValue(string CellReference, long Data) { Put(Cell(CellReference), Data); return true; }
        public bool SetCellValue(string CellReference, float Data) { Put(Cell(CellReference), (double)(decimal)Data); return true; }
        public bool SetCellValue(string CellReference, double Data) { Put(Cell(CellReference), Data); return true; }
        public bool SetCellValue(string CellReference, decimal Data) { Put(Cell(CellReference), Data); return true; }
        public bool SetCellValue(string CellReference, DateTime Data) { Put(Cell(CellReference), Data); return true; }

        /// <summary>Writes number text as a number (invariant culture); text that is no number stays text.</summary>
        public bool SetCellValueNumeric(int RowIndex, int ColumnIndex, string Data) { PutNumeric(Cell(RowIndex, ColumnIndex), Data); return true; }
        public bool SetCellValueNumeric(string CellReference, string Data) { PutNumeric(Cell(CellReference), Data); return true; }

        private static void PutNumeric(IXLCell cell, string data)
        {
            double d;
            if (double.TryParse(data, NumberStyles.Float, CultureInfo.InvariantCulture, out d))
                cell.Value = d;
            else
                cell.Value = data ?? "";
        }

        public string GetCellValueAsString(int RowIndex, int ColumnIndex) { return RowIndex < 1 || ColumnIndex < 1 ? "" : AsString(Cell(RowIndex, ColumnIndex)); }
        public string GetCellValueAsString(string CellReference) { return AsString(Cell(CellReference)); }
        public double GetCellValueAsDouble(int RowIndex, int ColumnIndex) { return AsDouble(Cell(RowIndex, ColumnIndex)); }
        public double GetCellValueAsDouble(string CellReference) { return AsDouble(Cell(CellReference)); }
        public int GetCellValueAsInt32(int RowIndex, int ColumnIndex) { return (int)Math.Round(AsDouble(Cell(RowIndex, ColumnIndex))); }
        public int GetCellValueAsInt32(string CellReference) { return (int)Math.Round(AsDouble(Cell(CellReference))); }
        public bool GetCellValueAsBoolean(int RowIndex, int ColumnIndex) { return AsBoolean(Cell(RowIndex, ColumnIndex)); }
        public bool GetCellValueAsBoolean(string CellReference) { return AsBoolean(Cell(CellReference)); }

        private static XLCellValue Read(IXLCell cell)
        {
            if (cell.HasFormula)
            {
                try { return cell.Value; } catch { return cell.CachedValue; }
            }
            return cell.Value;
        }

        private static string AsString(IXLCell cell)
        {
            XLCellValue v = Read(cell);
            switch (v.Type)
            {
                case XLDataType.Blank: return "";
                case XLDataType.Text: return v.GetText();
                case XLDataType.Number: return v.GetNumber().ToString(CultureInfo.InvariantCulture);
                case XLDataType.Boolean: return v.GetBoolean() ? "1" : "0";
                case XLDataType.DateTime: return v.GetDateTime().ToOADate().ToString(CultureInfo.InvariantCulture);
                case XLDataType.TimeSpan: return v.GetTimeSpan().TotalDays.ToString(CultureInfo.InvariantCulture);
                default: return v.ToString(CultureInfo.InvariantCulture);
            }
        }

        private static double AsDouble(IXLCell cell)
        {
            XLCellValue v = Read(cell);
            if (v.IsNumber) return v.GetNumber();
            if (v.IsBoolean) return v.GetBoolean() ? 1 : 0;
            if (v.IsDateTime) return v.GetDateTime().ToOADate();
            double d;
            if (v.IsText && double.TryParse(v.GetText(), NumberStyles.Float, CultureInfo.InvariantCulture, out d)) return d;
            return 0;
        }

        private static bool AsBoolean(IXLCell cell)
        {
            XLCellValue v = Read(cell);
            if (v.IsBoolean) return v.GetBoolean();
            if (v.IsNumber) return v.GetNumber() != 0;
            if (v.IsText)
            {
                string s = v.GetText().Trim();
                bool b;
                if (bool.TryParse(s, out b)) return b;
                return s == "1";
            }
            return false;
        }

        // ---- styles and layout ----

        public bool SetCellStyle(int RowIndex, int ColumnIndex, SLStyle Style) { Style.ApplyTo(Cell(RowIndex, ColumnIndex).Style); return true; }
        public bool SetCellStyle(string CellReference, SLStyle Style) { Style.ApplyTo(Cell(CellReference).Style); return true; }

        public bool SetCellStyle(int StartRowIndex, int StartColumnIndex, int EndRowIndex, int EndColumnIndex, SLStyle Style)
        {
            Style.ApplyTo(_sheet.Range(StartRowIndex, StartColumnIndex, EndRowIndex, EndColumnIndex).Style);
            return true;
        }


        public bool SetColumnStyle(int ColumnIndex, SLStyle Style) { Style.ApplyTo(_sheet.Column(ColumnIndex).Style); return true; }

        public bool SetColumnStyle(int StartColumnIndex, int EndColumnIndex, SLStyle Style)
        {
            Style.ApplyTo(_sheet.Columns(StartColumnIndex, EndColumnIndex).Style);
            return true;
        }

        public bool SetColumnWidth(int ColumnIndex, double ColumnWidth) { _sheet.Column(ColumnIndex).Width = ColumnWidth; return true; }

        public bool SetColumnWidth(int StartColumnIndex, int EndColumnIndex, double ColumnWidth)
        {
            _sheet.Columns(StartColumnIndex, EndColumnIndex).Width = ColumnWidth;
            return true;
        }

        public bool SetRowHeight(int RowIndex, double RowHeight) { _sheet.Row(RowIndex).Height = RowHeight; return true; }

        public bool SetRowHeight(int StartRowIndex, int EndRowIndex, double RowHeight)
        {
            _sheet.Rows(StartRowIndex, EndRowIndex).Height = RowHeight;
            return true;
        }

        public void AutoFitColumn(int ColumnIndex) { AutoFitColumn(ColumnIndex, ColumnIndex); }

        public void AutoFitColumn(int StartColumnIndex, int EndColumnIndex)
        {
            _sheet.Columns(StartColumnIndex, EndColumnIndex).AdjustToContents();
        }

        public void AutoFitColumn(int StartColumnIndex, int EndColumnIndex, double MaximumColumnWidth)
        {
            _sheet.Columns(StartColumnIndex, EndColumnIndex).AdjustToContents(0, MaximumColumnWidth);
        }

        public void AutoFitRow(int RowIndex) { AutoFitRow(RowIndex, RowIndex); }

        public void AutoFitRow(int StartRowIndex, int EndRowIndex)
        {
            _sheet.Rows(StartRowIndex, EndRowIndex).AdjustToContents();
        }

        public bool FreezePanes(int NumberOfTopMostRows, int NumberOfLeftMostColumns)
        {
            _sheet.SheetView.Freeze(NumberOfTopMostRows, NumberOfLeftMostColumns);
            return true;
        }


        // ---- tables ----

        public SLTable CreateTable(int StartRowIndex, int StartColumnIndex, int EndRowIndex, int EndColumnIndex)
        {
            return new SLTable(StartRowIndex, StartColumnIndex, EndRowIndex, EndColumnIndex);
        }

        public bool InsertTable(SLTable Table)
        {
            IXLRange range = _sheet.Range(Table.StartRowIndex, Table.StartColumnIndex, Table.EndRowIndex, Table.EndColumnIndex);
            // Excel tables need distinct, non-empty header texts: blanks and repeats get a number.
            var seen = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            int n = 1;
            foreach (IXLCell head in range.FirstRow().Cells())
            {
                string text = head.GetFormattedString();
                if (text.Length == 0 || seen.Contains(text))
                {
                    string baseText = text.Length == 0 ? "Column" : text;
                    do { text = baseText + n++; } while (seen.Contains(text));
                    head.Value = text;
                }
                seen.Add(text);
            }
            IXLTable table = range.CreateTable();
            table.Theme = Table.Theme;
            table.EmphasizeFirstColumn = Table.HasFirstColumnStyled;
            return true;
        }

        // ---- charts ----

        public SLChart CreateChart(int StartRowIndex, int StartColumnIndex, int EndRowIndex, int EndColumnIndex)
        {
            return CreateChart(StartRowIndex, StartColumnIndex, EndRowIndex, EndColumnIndex, false, false);
        }

        public SLChart CreateChart(int StartRowIndex, int StartColumnIndex, int EndRowIndex, int EndColumnIndex, bool RowsAsDataSeries, bool ShowHiddenData)
        {
            // ShowHiddenData is ignored in this stub, which plots nothing; in SpreadsheetLight it
            // decides whether data in hidden rows and columns is charted.
            return new SLChart(_sheet.Name, StartRowIndex, StartColumnIndex, EndRowIndex, EndColumnIndex, RowsAsDataSeries);
        }

        public SLRstType CreateRstType() { return new SLRstType(); }

        /// <summary>Notes the chart (type, data range, title) in a comment at its top-left cell.</summary>
        public bool InsertChart(SLChart Chart)
        {
            // SpreadsheetLight adds a chart drawing to the worksheet, but this stub draws nothing:
            // it keeps the chart in InsertedCharts and writes its description into a cell comment,
            // raising a position below 1 to 1.
            _charts.Add(Chart);
            _sheet.Cell(Math.Max(1, Chart.TopPosition), Math.Max(1, Chart.LeftPosition)).GetComment().AddText(Chart.Describe());
            return true;
        }

        /// <summary>Puts the chart on a sheet of its own, named as given, holding its note.</summary>
        public bool InsertChart(SLChart Chart, string ChartSheetName)
        {
            // SpreadsheetLight puts the chart on a new chartsheet, but this stub uses an ordinary
            // worksheet, reusing one that already has the name, and writes the chart's description
            // into A1.
            _charts.Add(Chart);
            IXLWorksheet ws = _book.Worksheets.Contains(ChartSheetName) ? _book.Worksheet(ChartSheetName) : _book.Worksheets.Add(ChartSheetName);
            ws.Cell(1, 1).Value = Chart.Describe();
            return true;
        }

        // ---- save ----

        public void Save()
        {
            if (_path == null) throw new InvalidOperationException("The document has no file name: use SaveAs.");
            SaveAs(_path);
        }

        public void SaveAs(string FileName)
        {
            _book.SaveAs(FileName);
            _path = FileName;
        }

        public void SaveAs(Stream OutputStream) { _book.SaveAs(OutputStream); }

        public void Dispose()
        {
            if (_book != null) _book.Dispose();
            _book = null;
        }
    }
}
