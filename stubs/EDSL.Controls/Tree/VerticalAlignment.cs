// Replacement for the maker's controls library (EDSL.Controls): Tree.VerticalAlignment, where a node control draws within its row.
namespace EDSL.Controls.Tree
{
    public enum VerticalAlignment
    {
        Top,
        Bottom,
        Center
    }
}
