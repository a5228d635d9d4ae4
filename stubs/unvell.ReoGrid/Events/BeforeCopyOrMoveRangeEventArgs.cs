// Replacement for ReoGrid: raised before a range is moved or copied; it can be cancelled.
using System;

namespace unvell.ReoGrid.Events
{
    public class BeforeCopyOrMoveRangeEventArgs : EventArgs
    {
        public bool IsCancelled { get; set; }
    }
}
