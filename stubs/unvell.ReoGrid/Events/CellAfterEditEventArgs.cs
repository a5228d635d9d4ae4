// Replacement for ReoGrid: raised after the user edits a cell; NewData is what will be stored and may be changed.
namespace unvell.ReoGrid.Events
{
    public class CellAfterEditEventArgs : CellEventArgs
    {
        public CellAfterEditEventArgs(Cell cell, object newData) : base(cell) { NewData = newData; }

        public object NewData { get; set; }
    }
}
