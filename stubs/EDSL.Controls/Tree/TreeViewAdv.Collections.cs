// Replacement for the maker's controls library (EDSL.Controls): Tree.TreeViewAdv's Columns and NodeControls collections.
using System.Collections.ObjectModel;
using EDSL.Controls.Tree.NodeControls;

namespace EDSL.Controls.Tree
{
    public partial class TreeViewAdv
    {
        public class TreeColumnCollection : Collection<TreeColumn>
        {
            private readonly TreeViewAdv owner;
            internal TreeColumnCollection(TreeViewAdv owner) { this.owner = owner; }

            public new TreeColumn this[int index]
            {
                get { return base[index]; }
                set { base[index] = value; }
            }

            public void AddRange(TreeColumn[] columns) { foreach (var c in columns) Add(c); }

            protected override void InsertItem(int index, TreeColumn item)
            {
                base.InsertItem(index, item);
                item.Owner = owner;
                owner.OnLayoutChanged();
            }

            protected override void RemoveItem(int index)
            {
                this[index].Owner = null;
                base.RemoveItem(index);
                owner.OnLayoutChanged();
            }

            protected override void ClearItems()
            {
                foreach (var c in this) c.Owner = null;
                base.ClearItems();
                owner.OnLayoutChanged();
            }
        }

        public class NodeControlsCollection : Collection<NodeControl>
        {
            private readonly TreeViewAdv owner;
            internal NodeControlsCollection(TreeViewAdv owner) { this.owner = owner; }

            public new NodeControl this[int index]
            {
                get { return base[index]; }
                set { base[index] = value; }
            }

            public void AddRange(NodeControl[] controls) { foreach (var c in controls) Add(c); }

            protected override void InsertItem(int index, NodeControl item)
            {
                if (item.Parent != null && item.Parent != owner) item.Parent.NodeControls.Remove(item);
                base.InsertItem(index, item);
                item.SetParent(owner);
                owner.OnLayoutChanged();
            }

            protected override void RemoveItem(int index)
            {
                this[index].SetParent(null);
                base.RemoveItem(index);
                owner.OnLayoutChanged();
            }

            protected override void ClearItems()
            {
                foreach (var c in this) c.SetParent(null);
                base.ClearItems();
                owner.OnLayoutChanged();
            }
        }
    }
}
