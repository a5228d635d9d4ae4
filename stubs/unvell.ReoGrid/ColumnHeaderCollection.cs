// Replacement for ReoGrid: a worksheet's column headers by 0-based column.
using System.Collections.Generic;

namespace unvell.ReoGrid
{
    public class ColumnHeaderCollection
    {
        internal readonly List<ColumnHeader> List = new List<ColumnHeader>();

        public ColumnHeader this[int index]
        {
            get
            {
                while (List.Count <= index) List.Add(new ColumnHeader(List.Count));
                return List[index];
            }
        }
    }
}
