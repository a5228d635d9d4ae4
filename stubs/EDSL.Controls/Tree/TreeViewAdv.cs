// Replacement for the maker's controls library (EDSL.Controls): Tree.TreeViewAdv, a tree with columns that shows an ITreeModel through its NodeControls.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using EDSL.Controls.Tree.NodeControls;

namespace EDSL.Controls.Tree
{
    public partial class TreeViewAdv : Control
    {
        private ITreeModel model;
        private readonly TreeNodeAdv root;
        private readonly Dictionary<object, TreeNodeAdv> byTag = new Dictionary<object, TreeNodeAdv>(new RefComparer());
        private readonly List<TreeNodeAdv> selection = new List<TreeNodeAdv>();
        private int updateCount;
        private bool selectionChangedPending;

        public event EventHandler SelectionChanged;
        public event ItemDragEventHandler ItemDrag;
        public event EventHandler<TreeColumnEventArgs> ColumnClicked;
        public event EventHandler<TreeNodeAdvMouseEventArgs> NodeMouseClick;
        public event EventHandler<TreeNodeAdvMouseEventArgs> NodeMouseDoubleClick;

        public TreeViewAdv()
        {
            root = new TreeNodeAdv(this, null);
            Columns = new TreeColumnCollection(this);
            NodeControls = new NodeControlsCollection(this);
            SelectedNodes = new ReadOnlyCollection<TreeNodeAdv>(selection);
            InitView();
        }

        #region properties set by the callers' designers
        public TreeColumnCollection Columns { get; }
        public NodeControlsCollection NodeControls { get; }
        public bool AsyncExpanding { get; set; }
        public bool AutoRowHeight { get; set; }
        public IToolTipProvider DefaultToolTipProvider { get; set; }
        public bool DisplayDraggingNodes { get; set; }
        public Color DragDropMarkColor { get; set; } = Color.Black;
        public bool FullRowSelect { get; set; }
        public bool HighlightDropPosition { get; set; } = true;
        public Color LineColor { get; set; } = SystemColors.ControlDark;
        public bool ShowLines { get; set; } = true;
        public bool ShowNodeToolTips { get; set; }
        public bool ShowPlusMinus { get; set; } = true;
        public bool LoadOnDemand { get; set; }
        public TreeSelectionMode SelectionMode { get; set; } = TreeSelectionMode.Single;

        private bool useColumns;
        public bool UseColumns
        {
            get { return useColumns; }
            set { useColumns = value; OnLayoutChanged(); }
        }

        private int rowHeight = 16;
        public int RowHeight
        {
            get { return rowHeight; }
            set { rowHeight = Math.Max(1, value); OnLayoutChanged(); }
        }
        #endregion

        #region model
        public ITreeModel Model
        {
            get { return model; }
            set
            {
                if (model == value) return;
                if (model != null)
                {
                    model.NodesInserted -= ModelNodesInserted;
                    model.NodesRemoved -= ModelNodesRemoved;
                    model.NodesChanged -= ModelNodesChanged;
                    model.StructureChanged -= ModelStructureChanged;
                }
                model = value;
                if (model != null)
                {
                    model.NodesInserted += ModelNodesInserted;
                    model.NodesRemoved += ModelNodesRemoved;
                    model.NodesChanged += ModelNodesChanged;
                    model.StructureChanged += ModelStructureChanged;
                }
                FullRebuild();
            }
        }

        /// <summary>The hidden row above the top-level rows.</summary>
        public TreeNodeAdv Root { get { return root; } }

        /// <summary>Every row, parents before their children.</summary>
        public IEnumerable<TreeNodeAdv> AllNodes
        {
            get
            {
                var stack = new Stack<TreeNodeAdv>();
                for (int i = root.ChildList.Count - 1; i >= 0; i--) stack.Push(root.ChildList[i]);
                while (stack.Count > 0)
                {
                    var n = stack.Pop();
                    yield return n;
                    for (int i = n.ChildList.Count - 1; i >= 0; i--) stack.Push(n.ChildList[i]);
                }
            }
        }

        /// <summary>The number of rows currently shown (those under expanded parents).</summary>
        public int ItemCount { get { return Rows.Count; } }

        public void BeginUpdate() { updateCount++; }

        public void EndUpdate()
        {
            if (updateCount > 0) updateCount--;
            if (updateCount == 0)
            {
                OnLayoutChanged();
                if (selectionChangedPending) RaiseSelectionChanged();
            }
        }

        public void ExpandAll() { root.ExpandAll(); }
        public void CollapseAll() { root.CollapseAll(); }

        public TreeNodeAdv FindNode(TreePath path)
        {
            if (path == null || path.IsEmpty()) return root;
            var n = root;
            foreach (var tag in path.FullPath)
            {
                n = n.ChildList.FirstOrDefault(c => ReferenceEquals(c.Tag, tag));
                if (n == null) return null;
            }
            return n;
        }

        public TreeNodeAdv FindNodeByTag(object tag)
        {
            TreeNodeAdv n;
            return tag != null && byTag.TryGetValue(tag, out n) ? n : null;
        }

        public TreePath GetPath(TreeNodeAdv node)
        {
            if (node == null || node == root) return TreePath.Empty;
            var tags = new Stack<object>();
            for (var n = node; n != null && n != root; n = n.Parent) tags.Push(n.Tag);
            return new TreePath(tags.ToArray());
        }

        private void FullRebuild()
        {
            EndEditing(false);
            var expanded = new HashSet<object>(AllNodes.Where(n => n.IsExpanded).Select(n => n.Tag), new RefComparer());
            var selected = selection.Select(n => n.Tag).ToList();
            foreach (var n in root.ChildList) Unregister(n);
            root.ChildList.Clear();
            bool hadSelection = selection.Count > 0;
            foreach (var n in selection) n.SetSelectedFlag(false);
            selection.Clear();
            if (model != null) ReadChildren(root);
            foreach (var n in AllNodes) if (expanded.Contains(n.Tag)) n.SetExpandedFlag(true);
            foreach (var t in selected)
            {
                var n = FindNodeByTag(t);
                if (n != null) { n.SetSelectedFlag(true); selection.Add(n); }
            }
            CurrentNode = selection.FirstOrDefault();
            OnLayoutChanged();
            if (hadSelection || selection.Count > 0) RaiseSelectionChanged();
        }

        private void ReadChildren(TreeNodeAdv parent)
        {
            var path = GetPath(parent);
            foreach (var tag in model.GetChildren(path))
            {
                var n = CreateNode(parent, tag);
                parent.ChildList.Add(n);
            }
        }

        private TreeNodeAdv CreateNode(TreeNodeAdv parent, object tag)
        {
            var n = new TreeNodeAdv(this, tag) { Parent = parent };
            if (tag != null) byTag[tag] = n;
            var path = GetPath(n);
            n.IsLeaf = model.IsLeaf(path);
            if (!n.IsLeaf) ReadChildren(n);
            return n;
        }

        private void Unregister(TreeNodeAdv n)
        {
            if (n.Tag != null) byTag.Remove(n.Tag);
            if (n.IsSelected) { n.SetSelectedFlag(false); selection.Remove(n); selectionChangedPending = true; }
            if (CurrentNode == n) CurrentNode = null;
            foreach (var c in n.ChildList) Unregister(c);
        }

        private void ModelNodesInserted(object sender, TreeModelEventArgs e)
        {
            var parent = FindNode(e.Path);
            if (parent == null) return;
            for (int i = 0; i < e.Children.Length; i++)
            {
                var existing = FindNodeByTag(e.Children[i]);
                if (existing != null && existing.Parent != null) { existing.Parent.ChildList.Remove(existing); Unregister(existing); }
                var n = CreateNode(parent, e.Children[i]);
                int at = e.Indices != null && i < e.Indices.Length ? Math.Min(Math.Max(0, e.Indices[i]), parent.ChildList.Count) : parent.ChildList.Count;
                parent.ChildList.Insert(at, n);
            }
            OnLayoutChanged();
            if (selectionChangedPending) RaiseSelectionChanged();
        }

        private void ModelNodesRemoved(object sender, TreeModelEventArgs e)
        {
            var parent = FindNode(e.Path);
            if (parent == null) return;
            foreach (var tag in e.Children)
            {
                var n = parent.ChildList.FirstOrDefault(c => ReferenceEquals(c.Tag, tag));
                if (n == null) continue;
                if (editNodeOwner != null && IsInside(editNodeOwner, n)) EndEditing(false);
                parent.ChildList.Remove(n);
                Unregister(n);
            }
            OnLayoutChanged();
            if (selectionChangedPending) RaiseSelectionChanged();
        }

        private static bool IsInside(TreeNodeAdv node, TreeNodeAdv ancestor)
        {
            for (var n = node; n != null; n = n.Parent) if (n == ancestor) return true;
            return false;
        }

        private void ModelNodesChanged(object sender, TreeModelEventArgs e)
        {
            if (updateCount == 0) Invalidate();
        }

        private void ModelStructureChanged(object sender, TreePathEventArgs e)
        {
            FullRebuild();
        }
        #endregion

        #region selection
        /// <summary>The first selected row; setting it selects that row only and shows it (no SelectionChanged when it already is the only selected row).</summary>
        public TreeNodeAdv SelectedNode
        {
            get { return selection.Count > 0 ? selection[0] : null; }
            set
            {
                if (value != null && selection.Count == 1 && selection[0] == value) { CurrentNode = value; EnsureVisible(value); return; }
                BeginUpdate();
                ClearSelection();
                if (value != null)
                {
                    for (var p = value.Parent; p != null && p != root; p = p.Parent) p.SetExpandedFlag(true);
                    value.IsSelected = true;
                    CurrentNode = value;
                }
                EndUpdate();
                if (value != null) EnsureVisible(value);
            }
        }

        public ReadOnlyCollection<TreeNodeAdv> SelectedNodes { get; }

        /// <summary>The row that has the focus (the last one clicked or moved to).</summary>
        public TreeNodeAdv CurrentNode { get; private set; }

        public void ClearSelection()
        {
            if (selection.Count == 0) return;
            foreach (var n in selection) n.SetSelectedFlag(false);
            selection.Clear();
            RaiseSelectionChanged();
        }

        internal void AddToSelection(TreeNodeAdv node)
        {
            if (SelectionMode == TreeSelectionMode.Single ||
                (SelectionMode == TreeSelectionMode.MultiSameParent && selection.Count > 0 && selection[0].Parent != node.Parent))
            {
                foreach (var n in selection) n.SetSelectedFlag(false);
                selection.Clear();
            }
            node.SetSelectedFlag(true);
            selection.Add(node);
            RaiseSelectionChanged();
        }

        internal void RemoveFromSelection(TreeNodeAdv node)
        {
            node.SetSelectedFlag(false);
            selection.Remove(node);
            RaiseSelectionChanged();
        }

        private void RaiseSelectionChanged()
        {
            if (updateCount > 0) { selectionChangedPending = true; return; }
            selectionChangedPending = false;
            Invalidate();
            SelectionChanged?.Invoke(this, EventArgs.Empty);
        }
        #endregion

        #region drag and drop
        /// <summary>The row under the mouse while something is dragged over the tree.</summary>
        public DropPosition DropPosition { get; private set; }

        /// <summary>Starts dragging the selected rows (the data is an array of TreeNodeAdv).</summary>
        public void DoDragDropSelectedNodes(DragDropEffects allowedEffects)
        {
            if (selection.Count > 0) DoDragDrop(selection.ToArray(), allowedEffects);
        }

        protected virtual void OnItemDrag(MouseButtons buttons, object item)
        {
            ItemDrag?.Invoke(this, new ItemDragEventArgs(buttons, item));
        }

        protected override void OnDragOver(DragEventArgs drgevent)
        {
            SetDropPosition(PointToClient(new Point(drgevent.X, drgevent.Y)));
            base.OnDragOver(drgevent);
        }

        protected override void OnDragEnter(DragEventArgs drgevent)
        {
            SetDropPosition(PointToClient(new Point(drgevent.X, drgevent.Y)));
            base.OnDragEnter(drgevent);
        }

        protected override void OnDragLeave(EventArgs e)
        {
            DropPosition = new DropPosition();
            Invalidate();
            base.OnDragLeave(e);
        }

        protected override void OnDragDrop(DragEventArgs drgevent)
        {
            SetDropPosition(PointToClient(new Point(drgevent.X, drgevent.Y)));
            base.OnDragDrop(drgevent);
            DropPosition = new DropPosition();
            Invalidate();
        }

        /// <summary>Sets DropPosition from a point in client coordinates: the row there, and whether the
        /// point is on its upper edge (Before), lower edge (After) or middle (Inside).</summary>
        internal void SetDropPosition(Point client)
        {
            var node = GetNodeAt(client);
            var pos = NodePosition.Inside;
            if (node != null)
            {
                var r = GetRowBounds(RowIndexOf(node));
                int y = client.Y - r.Y;
                if (y < r.Height / 4) pos = NodePosition.Before;
                else if (y > r.Height * 3 / 4) pos = NodePosition.After;
            }
            DropPosition = new DropPosition { Node = node, Position = pos };
            Invalidate();
        }
        #endregion

        private sealed class RefComparer : IEqualityComparer<object>
        {
            public new bool Equals(object x, object y) { return ReferenceEquals(x, y); }
            public int GetHashCode(object obj) { return RuntimeHelpers.GetHashCode(obj); }
        }
    }
}
