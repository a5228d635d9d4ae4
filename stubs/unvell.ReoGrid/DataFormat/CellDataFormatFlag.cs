// Replacement for ReoGrid: the kinds of cell data format callers set.
namespace unvell.ReoGrid.DataFormat
{
    public enum CellDataFormatFlag
    {
        Number
    }
}
