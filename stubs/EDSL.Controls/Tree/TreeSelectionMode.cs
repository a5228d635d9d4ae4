// Replacement for the maker's controls library (EDSL.Controls): Tree.TreeSelectionMode, how many rows a TreeViewAdv lets the user select.
namespace EDSL.Controls.Tree
{
    public enum TreeSelectionMode
    {
        Single,
        Multi,
        MultiSameParent
    }
}
