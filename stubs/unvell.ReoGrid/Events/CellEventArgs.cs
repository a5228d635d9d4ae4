// Replacement for ReoGrid: event data naming one cell.
using System;

namespace unvell.ReoGrid.Events
{
    public class CellEventArgs : EventArgs
    {
        public CellEventArgs(Cell cell) { Cell = cell; }

        public Cell Cell { get; private set; }
    }
}
