// Replacement for the maker's controls library (EDSL.Controls): Tree.TreeModelEventArgs, the children of one parent that were inserted, removed or changed.
namespace EDSL.Controls.Tree
{
    public class TreeModelEventArgs : TreePathEventArgs
    {
        public TreeModelEventArgs(TreePath parent, int[] indices, object[] children) : base(parent)
        {
            Indices = indices;
            Children = children;
        }

        public int[] Indices { get; }
        public object[] Children { get; }
    }
}
