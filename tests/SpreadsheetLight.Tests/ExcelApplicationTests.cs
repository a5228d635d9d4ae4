using System.IO;
using Microsoft.VisualBasic;
using Xunit;
using Excel = Microsoft.Office.Interop.Excel;

namespace SpreadsheetLight.Tests
{
    public class ExcelApplicationTests
    {
        // 009 TasImportController / WorksheetInput: Workbooks.Open, late-bound Worksheets[..].Cells[..] writes,
        // a marker looked up down column A, macros run (no-op), Save, Close, Quit.
        [Fact]
        public void WorkbookWrittenThroughNewAndProgIdReadsBack()
        {
            string path = Path.Combine(Path.GetTempPath(), "xl_book.xlsx");
            var app = new Excel.Application();
            Excel.Workbook made = app.Workbooks.Add();
            made.Worksheets["Sheet1"].Cells[3, "A"] = "B";
            made.SaveAs(path);
            app.Quit();

            dynamic app2 = Interaction.CreateObject("Excel.Application");
            Assert.IsType<Excel.Application>(app2);
            Excel.Workbook book = app2.Workbooks.Open(path, false);
            Excel.Worksheet sheet = book.Worksheets["Sheet1"] as Excel.Worksheet;
            int row = 0;
            for (int r = 1; r <= 10; r++) if (sheet.Cells[r, "A"].Value == "B") { row = r; break; }
            Assert.Equal(3, row);
            sheet.Cells[row + 1, 2] = 12.5;
            book.Worksheets["Sheet1"].Cells[row + 1, 3] = "FALSE";
            Assert.ThrowsAny<System.Exception>(() => { Excel.Worksheet missing = book.Worksheets["Lighting"]; });
            book.Application.Run("unlocksheets");
            book.Save();
            book.Close();
            app2.Quit();

            Excel.Worksheet again = new Excel.Application().Workbooks.Open(path).Worksheets[1];
            Assert.Equal(12.5, (double)again.Cells[4, 2].Value);
            Assert.False((bool)again.Cells[4, "C"].Value);
            Assert.Null(again.Cells[5, 1].Value);
        }
    }
}
