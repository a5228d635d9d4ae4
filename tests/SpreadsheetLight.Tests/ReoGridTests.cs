using System.IO;
using unvell.ReoGrid;
using unvell.ReoGrid.CellTypes;
using unvell.ReoGrid.IO;
using Xunit;

namespace SpreadsheetLight.Tests
{
    public class ReoGridTests
    {
        // 038 pnlGainsSetup: zones sheet and a profile sheet copied, values and dropdowns set, saved as
        // Excel 2007 and loaded into another control, read back by index and by [row, col] until null.
        [Fact]
        public void SheetsSavedAsXlsxLoadBackInOrder()
        {
            string path = Path.Combine(Path.GetTempPath(), "reo.T59");
            var grid = new ReoGridControl();
            Worksheet zones = grid.CurrentWorksheet;
            zones.Name = "Zones";
            zones.ColumnCount = 16;
            zones.HideColumns(0, 1);
            Worksheet occ = grid.CreateWorksheet("Occupancy");
            grid.AddWorksheet(occ);
            occ[0, 0] = "Studio";
            occ[0, 1] = "0.5";
            grid.CopyWorksheet(1, 2, "Equipment");
            zones[0, 0] = "guid-1";
            zones[0, 3] = new DropdownListCell(new object[] { "Studio", "Other" });
            zones[0, 3] = "Studio";
            zones[0, 6] = 4.5;
            grid.Save(path, FileFormat.Excel2007);

            var read = new ReoGridControl();
            read.Load(path, FileFormat.Excel2007);
            Assert.Equal(new[] { "Zones", "Occupancy", "Equipment" }, System.Linq.Enumerable.ToArray(System.Linq.Enumerable.Select(read.Worksheets, w => w.Name)));
            Assert.Equal("guid-1", read.Worksheets[0][0, 0]);
            Assert.Equal("Studio", read.Worksheets[0][0, 3].ToString());
            Assert.Equal(4.5, read.Worksheets[0][0, 6]);
            Assert.Null(read.Worksheets[0][1, 0]);
            Assert.Equal("Studio", read.Worksheets["Equipment"][0, 0]);
            Assert.False(read.Worksheets[0].Cells[0, 0].IsVisible);
        }
    }
}
