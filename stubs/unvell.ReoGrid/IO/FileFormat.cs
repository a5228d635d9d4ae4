// Replacement for ReoGrid: the file formats callers save and load.
namespace unvell.ReoGrid.IO
{
    public enum FileFormat
    {
        Excel2007
    }
}
