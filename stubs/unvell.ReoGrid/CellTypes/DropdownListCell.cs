// Replacement for ReoGrid: DropdownListCell, a cell body offering a fixed list of values (a combo box in the grid).
using System.Collections.Generic;

namespace unvell.ReoGrid.CellTypes
{
    public class DropdownListCell
    {
        public DropdownListCell(params object[] candidates) { Items = new List<object>(candidates ?? new object[0]); }

        public List<object> Items { get; private set; }

        public bool PullDownOnClick { get; set; } = true;
    }
}
