// Replacement for Karvonite: one undo step, the states before and after of the objects a change altered.
using System.Collections.Generic;

namespace MP.Karvonite
{
    internal sealed class ChangeRecord
    {
        public string Name;
        public readonly List<ObjectState> Before = new List<ObjectState>();
        public readonly List<ObjectState> After = new List<ObjectState>();
    }
}
