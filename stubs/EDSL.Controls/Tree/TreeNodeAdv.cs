// Replacement for the maker's controls library (EDSL.Controls): Tree.TreeNodeAdv, one row of a TreeViewAdv; Tag is the model's node.
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace EDSL.Controls.Tree
{
    public class TreeNodeAdv
    {
        private readonly List<TreeNodeAdv> children = new List<TreeNodeAdv>();
        private bool isExpanded;
        private bool isSelected;

        internal TreeNodeAdv(TreeViewAdv tree, object tag)
        {
            Tree = tree;
            Tag = tag;
            Children = new ReadOnlyCollection<TreeNodeAdv>(children);
        }

        public TreeViewAdv Tree { get; }

        /// <summary>The model object this row shows.</summary>
        public object Tag { get; }

        public TreeNodeAdv Parent { get; internal set; }

        public ReadOnlyCollection<TreeNodeAdv> Children { get; }

        public ReadOnlyCollection<TreeNodeAdv> Nodes { get { return Children; } }

        internal List<TreeNodeAdv> ChildList { get { return children; } }

        public int Index { get { return Parent == null ? -1 : Parent.children.IndexOf(this); } }

        /// <summary>0 for a top-level row.</summary>
        public int Level
        {
            get
            {
                int l = -1;
                for (var p = Parent; p != null; p = p.Parent) l++;
                return l;
            }
        }

        public bool IsLeaf { get; internal set; }

        /// <summary>The colour the row's text is drawn in (Empty: the tree's ForeColor).</summary>
        public System.Drawing.Color TextColor
        {
            get { return textColor; }
            set { textColor = value; Tree.Invalidate(); }
        }

        private System.Drawing.Color textColor = System.Drawing.Color.Empty;

        public TreeNodeAdv NextNode
        {
            get
            {
                int i = Index;
                return i >= 0 && i < Parent.children.Count - 1 ? Parent.children[i + 1] : null;
            }
        }

        public TreeNodeAdv PreviousNode
        {
            get
            {
                int i = Index;
                return i > 0 ? Parent.children[i - 1] : null;
            }
        }

        public bool IsExpanded
        {
            get { return isExpanded; }
            set { if (value) Expand(); else Collapse(); }
        }

        public bool IsSelected
        {
            get { return isSelected; }
            set
            {
                if (isSelected == value) return;
                if (value) Tree.AddToSelection(this); else Tree.RemoveFromSelection(this);
            }
        }

        internal void SetSelectedFlag(bool value) { isSelected = value; }
        internal void SetExpandedFlag(bool value) { isExpanded = value; }

        /// <summary>True when every ancestor is expanded, so the row is on screen (scrolling aside).</summary>
        public bool IsVisible
        {
            get
            {
                for (var p = Parent; p != null && p.Parent != null; p = p.Parent)
                    if (!p.isExpanded) return false;
                return true;
            }
        }

        /// <summary>
        /// Expand and Collapse only set the flag and redo the layout, with no Expanding, Expanded,
        /// Collapsing or Collapsed events; the library's tree raises those events around each
        /// expand or collapse.
        /// </summary>
        public void Expand()
        {
            if (isExpanded) return;
            isExpanded = true;
            Tree.OnLayoutChanged();
        }

        public void Collapse()
        {
            if (!isExpanded) return;
            isExpanded = false;
            Tree.OnLayoutChanged();
        }

        public void ExpandAll()
        {
            Tree.BeginUpdate();
            SetExpandedAll(this, true);
            Tree.EndUpdate();
        }

        public void CollapseAll()
        {
            Tree.BeginUpdate();
            SetExpandedAll(this, false);
            Tree.EndUpdate();
        }

        private static void SetExpandedAll(TreeNodeAdv n, bool value)
        {
            if (n.Parent != null) n.isExpanded = value;
            foreach (var c in n.children) SetExpandedAll(c, value);
            n.Tree.OnLayoutChanged();
        }

        public override string ToString() { return Tag == null ? "" : Tag.ToString(); }
    }
}
