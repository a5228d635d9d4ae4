// Replacement for the maker's controls library (EDSL.Controls): Tree.TreePath, the chain of model objects from the root to one node.
using System;

namespace EDSL.Controls.Tree
{
    public class TreePath
    {
        public static readonly TreePath Empty = new TreePath();

        private readonly object[] path;

        public TreePath() { path = new object[0]; }
        public TreePath(object node) { path = new[] { node }; }
        public TreePath(object[] path) { this.path = path ?? new object[0]; }

        public object[] FullPath { get { return path; } }
        public object LastNode { get { return path.Length > 0 ? path[path.Length - 1] : null; } }
        public object FirstNode { get { return path.Length > 0 ? path[0] : null; } }
        public bool IsEmpty() { return path.Length == 0; }
    }
}
