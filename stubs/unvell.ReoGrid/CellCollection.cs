// Replacement for ReoGrid: a worksheet's cells by 0-based row and column (made on first use).
namespace unvell.ReoGrid
{
    public class CellCollection
    {
        private readonly Worksheet _sheet;

        internal CellCollection(Worksheet sheet) { _sheet = sheet; }

        public Cell this[int row, int col] { get { return _sheet.CreateAndGetCell(row, col); } }
    }
}
