// Replacement for the maker's controls library (EDSL.Controls): Tree.NodeControls.NodeStateIcon, a NodeIcon that shows an open or closed folder or a leaf mark where the node gives no image.
using System.Drawing;

namespace EDSL.Controls.Tree.NodeControls
{
    public class NodeStateIcon : NodeIcon
    {
        private static Image leaf, opened, closed;

        protected override Image GetIcon(TreeNodeAdv node)
        {
            var img = base.GetIcon(node);
            if (img != null) return img;
            if (node.IsLeaf || node.Children.Count == 0) return leaf ?? (leaf = Glyph(false, false));
            return node.IsExpanded ? (opened ?? (opened = Glyph(true, true))) : (closed ?? (closed = Glyph(true, false)));
        }

        private static Image Glyph(bool folder, bool open)
        {
            var bmp = new Bitmap(16, 16);
            using (var g = Graphics.FromImage(bmp))
            {
                if (folder)
                {
                    g.FillRectangle(open ? Brushes.Khaki : Brushes.Goldenrod, 1, 4, 14, 10);
                    g.DrawRectangle(Pens.DarkGoldenrod, 1, 4, 14, 10);
                }
                else
                {
                    g.FillRectangle(Brushes.White, 3, 1, 10, 14);
                    g.DrawRectangle(Pens.Gray, 3, 1, 10, 14);
                }
            }
            return bmp;
        }
    }
}
