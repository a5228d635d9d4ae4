// Replacement for ReoGrid: RangePosition, a block of cells by 0-based first and last row and column.
namespace unvell.ReoGrid
{
    public struct RangePosition
    {
        public RangePosition(int row, int col, int endRow, int endCol) { Row = row; Col = col; EndRow = endRow; EndCol = endCol; }

        public int Row { get; }
        public int Col { get; }
        public int EndRow { get; }
        public int EndCol { get; }
    }
}
