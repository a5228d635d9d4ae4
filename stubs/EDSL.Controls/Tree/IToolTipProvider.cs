// Replacement for the maker's controls library (EDSL.Controls): Tree.IToolTipProvider, gives the tool tip of a cell of a TreeViewAdv.
using EDSL.Controls.Tree.NodeControls;

namespace EDSL.Controls.Tree
{
    public interface IToolTipProvider
    {
        string GetToolTip(TreeNodeAdv node, NodeControl nodeControl);
    }
}
