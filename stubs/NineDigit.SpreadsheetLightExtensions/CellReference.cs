// Replacement for the NineDigit SpreadsheetLight extensions: CellReference, a 1-based cell position that moves
// a column or a line on.
namespace NineDigit.SpreadsheetLightExtensions
{
    public struct CellReference
    {
        public CellReference(int row, int column) { Row = row; Column = column; }

        public int Row { get; }
        public int Column { get; }

        public static CellReference TopLeft { get { return new CellReference(1, 1); } }

        public CellReference NextColumn() { return new CellReference(Row, Column + 1); }

        public CellReference NextLine() { return new CellReference(Row + 1, Column); }

        public CellReference StartOfNextLine() { return new CellReference(Row + 1, 1); }
    }
}
