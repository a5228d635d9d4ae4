// Replacement for SpreadsheetLight: SLChart, a chart over a data range; it records what callers set, and
// SLDocument.InsertChart notes it in the workbook (ClosedXML draws no charts).
using System.Collections.Generic;
using ClosedXML.Excel;
using DocumentFormat.OpenXml.Drawing.Charts;

namespace SpreadsheetLight.Charts
{
    public class SLChart
    {
        private readonly Dictionary<int, SLDataSeriesOptions> _series = new Dictionary<int, SLDataSeriesOptions>();

        internal SLChart(string sheetName, int startRow, int startColumn, int endRow, int endColumn, bool rowsAsDataSeries)
        {
            SheetName = sheetName;
            DataRange = XLHelper.GetColumnLetterFromNumber(startColumn) + startRow + ":" + XLHelper.GetColumnLetterFromNumber(endColumn) + endRow;
            RowsAsDataSeries = rowsAsDataSeries;
            ChartType = "Column";
            ShowEmptyCellsAs = DisplayBlanksAsValues.Zero;
            ShowTitle = true;
        }

        public string SheetName { get; private set; }
        /// <summary>The data range the caller gave, e.g. "B100:F140".</summary>
        public string DataRange { get; private set; }
        public bool RowsAsDataSeries { get; private set; }
        public string ChartType { get; private set; }
        public int TopPosition { get; private set; }
        public int LeftPosition { get; private set; }
        public int BottomPosition { get; private set; }
        public int RightPosition { get; private set; }
        public bool ShowTitle { get; private set; }
        public bool ShowPrimaryValueAxis { get; private set; } = true;
        public bool ShowPrimaryTextAxis { get; private set; } = true;

        public DisplayBlanksAsValues ShowEmptyCellsAs { get; set; }
        public SLTitle Title { get; } = new SLTitle();
        public SLAxis PrimaryValueAxis { get; } = new SLAxis();
        public SLAxis PrimaryTextAxis { get; } = new SLAxis();

        public void SetChartType(SLScatterChartType ChartType) { this.ChartType = ChartType.ToString(); }
        public void SetChartType(SLBarChartType ChartType) { this.ChartType = ChartType.ToString(); }
        public void SetChartType(SLLineChartType ChartType) { this.ChartType = ChartType.ToString(); }

        public void SetChartPosition(double TopPosition, double LeftPosition, double BottomPosition, double RightPosition)
        {
            // Casting truncates, so 2.5 becomes 2. SpreadsheetLight keeps the fraction as a
            // part-way offset into the row or column.
            this.TopPosition = (int)TopPosition; this.LeftPosition = (int)LeftPosition;
            this.BottomPosition = (int)BottomPosition; this.RightPosition = (int)RightPosition;
        }

        /// <summary>
        /// The argument sets ShowTitle, so ShowChartTitle(false) leaves the title off. In
        /// SpreadsheetLight the call shows the title and the argument only says whether it overlays
        /// the plot area.
        /// </summary>
        public void ShowChartTitle(bool Overlay) { ShowTitle = Overlay; }
        public void HidePrimaryValueAxis() { ShowPrimaryValueAxis = false; }
        public void HidePrimaryTextAxis() { ShowPrimaryTextAxis = false; }

        /// <summary>Index is 1-based, as the callers count series.</summary>
        public SLDataSeriesOptions GetDataSeriesOptions(int DataSeriesIndex)
        {
            SLDataSeriesOptions o;
            return _series.TryGetValue(DataSeriesIndex, out o) ? o.Clone() : new SLDataSeriesOptions();
        }

        public bool SetDataSeriesOptions(int DataSeriesIndex, SLDataSeriesOptions Options)
        {
            _series[DataSeriesIndex] = Options.Clone();
            return true;
        }

        internal string Describe()
        {
            return ChartType + " chart of '" + SheetName + "'!" + DataRange + (Title.Text.Length > 0 ? ": " + Title.Text : "");
        }
    }
}
