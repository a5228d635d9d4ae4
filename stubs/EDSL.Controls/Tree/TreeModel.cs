// Replacement for the maker's controls library (EDSL.Controls): Tree.TreeModel, a model of Node objects under one hidden root.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace EDSL.Controls.Tree
{
    public class TreeModel : ITreeModel
    {
        public TreeModel()
        {
            Root = new Node();
            Root.owner = this;
        }

        public Node Root { get; }

        /// <summary>The top-level nodes.</summary>
        public Collection<Node> Nodes { get { return Root.Nodes; } }

        public event EventHandler<TreeModelEventArgs> NodesChanged;
        public event EventHandler<TreeModelEventArgs> NodesInserted;
        public event EventHandler<TreeModelEventArgs> NodesRemoved;
        public event EventHandler<TreePathEventArgs> StructureChanged;

        /// <summary>The path from the top to <paramref name="node"/> (empty for the root).</summary>
        public TreePath GetPath(Node node)
        {
            if (node == null || node == Root) return TreePath.Empty;
            var stack = new Stack<object>();
            while (node != Root && node != null)
            {
                stack.Push(node);
                node = node.Parent;
            }
            return new TreePath(stack.ToArray());
        }

        public Node FindNode(TreePath path)
        {
            return path == null || path.IsEmpty() ? Root : path.LastNode as Node;
        }

        public virtual IEnumerable GetChildren(TreePath treePath)
        {
            var node = FindNode(treePath);
            return node == null ? (IEnumerable)new object[0] : node.Nodes;
        }

        public virtual bool IsLeaf(TreePath treePath)
        {
            var node = FindNode(treePath);
            return node == null || node.IsLeaf;
        }

        /// <summary>Tells the trees to read the whole model again.</summary>
        public void OnStructureChanged()
        {
            StructureChanged?.Invoke(this, new TreePathEventArgs(TreePath.Empty));
        }

        internal void OnNodeInserted(Node parent, int index, Node node)
        {
            NodesInserted?.Invoke(this, new TreeModelEventArgs(GetPath(parent), new[] { index }, new object[] { node }));
        }

        internal void OnNodeRemoved(Node parent, int index, Node node)
        {
            NodesRemoved?.Invoke(this, new TreeModelEventArgs(GetPath(parent), new[] { index }, new object[] { node }));
        }

        internal void OnNodeChanged(Node parent, int index, Node node)
        {
            NodesChanged?.Invoke(this, new TreeModelEventArgs(GetPath(parent), new[] { index }, new object[] { node }));
        }
    }
}
