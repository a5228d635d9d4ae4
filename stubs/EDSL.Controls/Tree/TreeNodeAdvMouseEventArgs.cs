// Replacement for the maker's controls library (EDSL.Controls): Tree.TreeNodeAdvMouseEventArgs, a mouse click on a row of a TreeViewAdv.
using System.Drawing;
using System.Windows.Forms;
using EDSL.Controls.Tree.NodeControls;

namespace EDSL.Controls.Tree
{
    public class TreeNodeAdvMouseEventArgs : MouseEventArgs
    {
        public TreeNodeAdvMouseEventArgs(MouseEventArgs e, TreeNodeAdv node, NodeControl control)
            : base(e.Button, e.Clicks, e.X, e.Y, e.Delta)
        {
            Node = node;
            Control = control;
            ModifierKeys = System.Windows.Forms.Control.ModifierKeys;
        }

        /// <summary>The row clicked.</summary>
        public TreeNodeAdv Node { get; }

        /// <summary>The node control under the mouse, or Nothing.</summary>
        public NodeControl Control { get; }

        public Keys ModifierKeys { get; }

        public bool Handled { get; set; }

        public Point ViewLocation { get { return Location; } }
    }
}
