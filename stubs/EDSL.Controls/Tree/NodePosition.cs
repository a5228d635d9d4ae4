// Replacement for the maker's controls library (EDSL.Controls): Tree.NodePosition, where a drop lands relative to the row under the mouse.
namespace EDSL.Controls.Tree
{
    public enum NodePosition
    {
        Inside,
        Before,
        After
    }
}
