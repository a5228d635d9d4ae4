// Replacement for ReoGrid: raised before an operation (a paste) on a range; it can be cancelled.
using System;

namespace unvell.ReoGrid.Events
{
    public class BeforeRangeOperationEventArgs : EventArgs
    {
        public BeforeRangeOperationEventArgs(RangePosition range) { Range = range; }

        public RangePosition Range { get; private set; }

        public bool IsCancelled { get; set; }
    }
}
