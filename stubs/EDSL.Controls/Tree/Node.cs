// Replacement for the maker's controls library (EDSL.Controls): Tree.Node, a node of a TreeModel; callers derive their own nodes from it and bind columns to their properties.
using System;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Windows.Forms;

namespace EDSL.Controls.Tree
{
    public class Node
    {
        private string text;
        private CheckState checkState;
        private Image image;
        private object tag;
        private Node parent;

        public Node() : this(string.Empty) { }

        public Node(string text)
        {
            this.text = text;
            Nodes = new NodeCollection(this);
        }

        /// <summary>The node's children.</summary>
        public Collection<Node> Nodes { get; }

        public Node Parent
        {
            get { return parent; }
            set
            {
                if (value == parent) return;
                if (parent != null) parent.Nodes.Remove(this);
                if (value != null) value.Nodes.Add(this);
            }
        }

        /// <summary>The model the node belongs to (through its root), or Nothing.</summary>
        public TreeModel Model
        {
            get
            {
                Node n = this;
                while (n.parent != null) n = n.parent;
                return n.owner;
            }
        }

        internal TreeModel owner;
        internal void SetParent(Node p) { parent = p; }

        public int Index { get { return parent == null ? -1 : parent.Nodes.IndexOf(this); } }

        public Node NextNode
        {
            get
            {
                int i = Index;
                return i >= 0 && i < parent.Nodes.Count - 1 ? parent.Nodes[i + 1] : null;
            }
        }

        public Node PreviousNode
        {
            get
            {
                int i = Index;
                return i > 0 ? parent.Nodes[i - 1] : null;
            }
        }

        public virtual string Text
        {
            get { return text; }
            set { if (text != value) { text = value; NotifyModel(); } }
        }

        public object Tag
        {
            get { return tag; }
            set { tag = value; }
        }

        public Image Image
        {
            get { return image; }
            set { if (image != value) { image = value; NotifyModel(); } }
        }

        public virtual CheckState CheckState
        {
            get { return checkState; }
            set { if (checkState != value) { checkState = value; NotifyModel(); } }
        }

        public bool IsChecked
        {
            get { return CheckState != CheckState.Unchecked; }
            set { CheckState = value ? CheckState.Checked : CheckState.Unchecked; }
        }

        public virtual bool IsLeaf { get { return false; } }

        public override string ToString() { return Text; }

        /// <summary>Tells the model that this node's values changed, so trees showing it redraw.</summary>
        protected void NotifyModel()
        {
            var m = Model;
            if (m != null && parent != null) m.OnNodeChanged(parent, Index, this);
        }

        private class NodeCollection : Collection<Node>
        {
            private readonly Node owner;
            public NodeCollection(Node owner) { this.owner = owner; }

            protected override void InsertItem(int index, Node item)
            {
                if (item == null) throw new ArgumentNullException(nameof(item));
                if (item.parent == owner) { if (IndexOf(item) < index) index--; Remove(item); }
                else if (item.parent != null) item.parent.Nodes.Remove(item);
                base.InsertItem(index, item);
                item.parent = owner;
                owner.Model?.OnNodeInserted(owner, index, item);
            }

            protected override void RemoveItem(int index)
            {
                var item = this[index];
                base.RemoveItem(index);
                item.parent = null;
                owner.Model?.OnNodeRemoved(owner, index, item);
            }

            protected override void SetItem(int index, Node item)
            {
                RemoveItem(index);
                InsertItem(index, item);
            }

            protected override void ClearItems()
            {
                while (Count > 0) RemoveItem(Count - 1);
            }
        }
    }
}
