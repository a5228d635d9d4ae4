/*
 * Shows a tree as a flat ListView. _rows holds the visible nodes in display order. A hidden root
 * with a null Tag owns the top-level nodes and never appears in _rows. Expanding a node fetches
 * its children from the model on first use and inserts all of its visible descendants straight
 * after it. Collapsing removes that same number of rows.
 */
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;

namespace WindowSunDurationCalculator.Tree
{
    /// <summary>A ListView whose rows are the visible nodes of a tree built from an ITreeModel.</summary>
    public class TreeList : ListView
    {
        private ITreeModel _model;
        private TreeNode _root;
        private readonly ObservableCollectionAdv<TreeNode> _rows = new ObservableCollectionAdv<TreeNode>();

        public TreeList()
        {
            // A placeholder root, so that Nodes can be read before any Model is set.
            _root = new TreeNode(this, null, null);
            ItemsSource = _rows;
        }

        public ITreeModel Model
        {
            get { return _model; }
            set
            {
                _model = value;
                _root = new TreeNode(this, null, null);
                // SetExpanded marks the root without going through IsExpanded, so it raises no
                // event and starts no second expansion.
                _root.SetExpanded();
                _rows.Clear();
                // GetChildren(null) supplies the top level. Because the root is not in _rows,
                // IndexOf gives -1 and the rows are inserted at 0.
                ExpandNode(_root);
            }
        }

        /// <summary>The top-level nodes.</summary>
        public IEnumerable<TreeNode> Nodes => _root.Children;

        internal TreeNode PendingFocusNode { get; set; }

        internal void ExpandNode(TreeNode node)
        {
            // Children are loaded only while the list is empty. Later model changes are not picked
            // up, and a node with no children asks the model again on every expansion.
            if (node.Children.Count == 0 && _model != null)
            {
                var children = _model.GetChildren(node.Tag);
                if (children != null)
                    foreach (object o in children) node.Children.Add(new TreeNode(this, o, node));
            }
            // For example, a node at row 3 with two children, the first of them expanded with one
            // child of its own, fills rows 4, 5 and 6.
            _rows.InsertRange(_rows.IndexOf(node) + 1, VisibleRows(node));
        }

        internal void CollapseNode(TreeNode node)
        {
            // The count comes from a fresh walk of the descendants, so it matches what was
            // inserted only if no child's expansion has changed since.
            _rows.RemoveRange(_rows.IndexOf(node) + 1, new List<TreeNode>(VisibleRows(node)).Count);
        }

        /// <summary>
        /// Walks depth first: each child, followed by the rows of that child if it is expanded.
        /// </summary>
        private static IEnumerable<TreeNode> VisibleRows(TreeNode node)
        {
            foreach (var child in node.Children)
            {
                yield return child;
                if (child.IsExpanded)
                    foreach (var row in VisibleRows(child)) yield return row;
            }
        }

        protected override DependencyObject GetContainerForItemOverride() => new TreeListItem();

        protected override bool IsItemItsOwnContainerOverride(object item) => item is TreeListItem;

        protected override void PrepareContainerForItemOverride(DependencyObject element, object item)
        {
            var container = (TreeListItem)element;
            container.Node = item as TreeNode;
            // The base class receives the model object, which becomes the row's data context. If
            // the Tag is null, the node itself is used.
            base.PrepareContainerForItemOverride(element, container.Node?.Tag ?? item);
            // Focus waits until the pending node's container has been generated.
            if (PendingFocusNode != null && PendingFocusNode == container.Node)
            {
                PendingFocusNode = null;
                container.Focus();
            }
        }
    }
}
