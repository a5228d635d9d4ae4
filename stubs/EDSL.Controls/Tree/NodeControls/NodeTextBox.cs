// Replacement for the maker's controls library (EDSL.Controls): Tree.NodeControls.NodeTextBox, shows a node property as text and edits it in a text box.
namespace EDSL.Controls.Tree.NodeControls
{
    public class NodeTextBox : BaseTextControl
    {
    }
}
