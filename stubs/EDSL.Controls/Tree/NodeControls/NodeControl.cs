// Replacement for the maker's controls library (EDSL.Controls): Tree.NodeControls.NodeControl, the base of the parts a TreeViewAdv row is drawn with.
using System.ComponentModel;
using System.Drawing;

namespace EDSL.Controls.Tree.NodeControls
{
    [ToolboxItem(false), DesignTimeVisible(false)]
    public abstract class NodeControl : Component
    {
        private TreeViewAdv parent;
        private TreeColumn parentColumn;

        /// <summary>The tree the control draws in (set when it is added to the tree's NodeControls).</summary>
        public TreeViewAdv Parent
        {
            get { return parent; }
            set
            {
                if (parent == value) return;
                if (parent != null) parent.NodeControls.Remove(this);
                if (value != null && !value.NodeControls.Contains(this)) value.NodeControls.Add(this);
            }
        }

        internal void SetParent(TreeViewAdv tree) { parent = tree; }

        /// <summary>The column the control draws in when the tree uses columns.</summary>
        public TreeColumn ParentColumn
        {
            get { return parentColumn; }
            set { parentColumn = value; parent?.OnLayoutChanged(); }
        }

        public int LeftMargin { get; set; }

        public VerticalAlignment VerticalAlign { get; set; } = VerticalAlignment.Center;

        /// <summary>The width and height the control wants for <paramref name="node"/>.</summary>
        public abstract Size MeasureSize(TreeNodeAdv node, Graphics g);

        /// <summary>Draws the control's part of <paramref name="node"/>'s row inside <paramref name="bounds"/>.</summary>
        public abstract void Draw(TreeNodeAdv node, Graphics g, Rectangle bounds, bool selected);

        /// <summary>A left click on the control's part of a row; returns True when it handled the click.</summary>
        internal virtual bool OnClick(TreeNodeAdv node, bool wasSelected, Rectangle bounds) { return false; }

        protected Rectangle Align(Rectangle bounds, Size size)
        {
            int y = bounds.Y;
            if (VerticalAlign == VerticalAlignment.Center) y = bounds.Y + (bounds.Height - size.Height) / 2;
            else if (VerticalAlign == VerticalAlignment.Bottom) y = bounds.Bottom - size.Height;
            return new Rectangle(bounds.X + LeftMargin, y, size.Width, size.Height);
        }
    }
}
