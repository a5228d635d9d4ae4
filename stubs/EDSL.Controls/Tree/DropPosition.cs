// Replacement for the maker's controls library (EDSL.Controls): Tree.DropPosition, the row under the mouse during a drag.
namespace EDSL.Controls.Tree
{
    public struct DropPosition
    {
        public TreeNodeAdv Node { get; set; }
        public NodePosition Position { get; set; }
    }
}
