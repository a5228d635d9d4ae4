// Replacement for the maker's controls library (EDSL.Controls): Tree.TreeColumnEventArgs, the column whose header was clicked.
using System;

namespace EDSL.Controls.Tree
{
    public class TreeColumnEventArgs : EventArgs
    {
        public TreeColumnEventArgs(TreeColumn column) { Column = column; }
        public TreeColumn Column { get; }
    }
}
