// Replacement for ReoGrid: how a column filter shows itself.
namespace unvell.ReoGrid.Data
{
    public enum AutoColumnFilterUI
    {
        DropdownButtonAndPanel
    }
}
