// Replacement for the maker's controls library (EDSL.Controls): Tree.TreePathEventArgs, names the part of a model that changed.
using System;

namespace EDSL.Controls.Tree
{
    public class TreePathEventArgs : EventArgs
    {
        public TreePathEventArgs() { Path = new TreePath(); }
        public TreePathEventArgs(TreePath path) { Path = path; }
        public TreePath Path { get; }
    }
}
