// Replacement for ReoGrid: the control's worksheets, by 0-based index or by name.
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace unvell.ReoGrid
{
    public class WorksheetCollection : IEnumerable<Worksheet>
    {
        internal readonly List<Worksheet> List = new List<Worksheet>();

        public Worksheet this[int index] { get { return List[index]; } }

        /// <summary>Null when no sheet has that name.</summary>
        public Worksheet this[string name] { get { return List.FirstOrDefault(w => w.Name == name); } }

        public IEnumerator<Worksheet> GetEnumerator() { return List.GetEnumerator(); }

        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}
