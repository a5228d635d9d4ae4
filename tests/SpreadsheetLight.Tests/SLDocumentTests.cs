using System.IO;
using System.Linq;
using ClosedXML.Excel;
using SpreadsheetLight;
using SpreadsheetLight.Charts;
using Xunit;

namespace SpreadsheetLight.Tests
{
    public class SLDocumentTests
    {
        // 010 DataExporter: an empty workbook saved and reopened by path, a sheet added (and so selected),
        // the default sheet deleted, Save; then 041 CBDMZone.Load reads it back from a stream.
        [Fact]
        public void ValuesWrittenThroughSavedPathReadBackFromStream()
        {
            string path = Path.Combine(Path.GetTempPath(), "sl_values.xlsx");
            new SLDocument().SaveAs(path);
            var doc = new SLDocument(path);
            doc.AddWorksheet("FileInfo");
            doc.SetCellValue(1, 1, "Weather Lat");
            doc.SetCellValueNumeric(1, 2, 51.5.ToString(System.Globalization.CultureInfo.InvariantCulture));
            doc.SetCellValue(2, 1, "FileVersion");
            doc.SetCellValue(2, 2, 3);
            doc.SetCellValue(3, 1, "Daylight OmitExternal");
            doc.SetCellValue(3, 2, true);
            doc.SetCellValue("C1", 1.25f);
            doc.DeleteWorksheet("Sheet1");
            doc.Save();

            using (var read = new SLDocument(File.OpenRead(path)))
            {
                Assert.Equal(new[] { "FileInfo" }, read.GetSheetNames().ToArray());
                read.SelectWorksheet("FileInfo");
                Assert.Equal("Weather Lat", read.GetCellValueAsString(1, 1));
                Assert.Equal(51.5, read.GetCellValueAsDouble(1, 2));
                Assert.Equal(3, read.GetCellValueAsInt32(2, 2));
                Assert.True(read.GetCellValueAsBoolean(3, 2));
                Assert.Equal(1.25, read.GetCellValueAsDouble("C1"));
                Assert.Equal("", read.GetCellValueAsString(4, 1));
            }
        }

        // 036 Form1.2 / 020 modExport / 032 modExport: styled header, table, formula, chart, renamed and moved sheets.
        [Fact]
        public void StylesTableFormulaAndChartReachTheFile()
        {
            string path = Path.Combine(Path.GetTempPath(), "sl_styles.xlsx");
            var doc = new SLDocument();
            doc.RenameWorksheet(SLDocument.DefaultFirstSheetName, "PMV");
            doc.SetCellValue(1, 1, "Zone");
            doc.SetCellValue(1, 2, "A");
            doc.SetCellValue(2, 1, "Z1");
            doc.SetCellValue(2, 2, 4.0);
            doc.SetCellValue(2, 3, "=B2*2");
            var bold = new SLStyle();
            bold.Font.Bold = true;
            bold.Border.BottomBorder.BorderStyle = DocumentFormat.OpenXml.Spreadsheet.BorderStyleValues.Thin;
            bold.FormatCode = "#,##0.00";
            var tbl = doc.CreateTable(1, 1, 2, 2);
            tbl.SetTableStyle(SLTableStyleTypeValues.Light21);
            tbl.HasFirstColumnStyled = true;
            doc.InsertTable(tbl);
            doc.SetCellStyle(1, 1, 2, 2, bold);
            doc.AutoFitColumn(1);
            doc.FreezePanes(1, 1);
            SLChart chart = doc.CreateChart(1, 1, 2, 2, true, false);
            chart.SetChartType(SLLineChartType.Line);
            doc.InsertChart(chart, "PMV Graph");
            doc.AddWorksheet("Inputs");
            doc.MoveWorksheet("Inputs", 1);
            doc.SaveAs(path);

            using (var book = new XLWorkbook(path))
            {
                Assert.Equal(new[] { "Inputs", "PMV", "PMV Graph" }, book.Worksheets.Select(w => w.Name).ToArray());
                IXLWorksheet ws = book.Worksheet("PMV");
                Assert.Equal(XLTableTheme.TableStyleLight21, ws.Tables.Single().Theme);
                Assert.True(ws.Cell(2, 2).Style.Font.Bold);
                Assert.Equal(XLBorderStyleValues.Thin, ws.Cell(2, 2).Style.Border.BottomBorder);
                Assert.Equal("#,##0.00", ws.Cell(2, 2).Style.NumberFormat.Format);
                Assert.Equal("B2*2", ws.Cell(2, 3).FormulaA1);
                Assert.Contains("'PMV'!A1:B2", book.Worksheet("PMV Graph").Cell(1, 1).GetString());
            }
        }
    }
}
