// Replacement for the maker's controls library (EDSL.Controls): Tree.NodeControls.NodeIcon, shows an Image property of the node.
using System.Drawing;

namespace EDSL.Controls.Tree.NodeControls
{
    public class NodeIcon : BindableControl
    {
        private const int IconSize = 16;

        /// <summary>The image the row shows (Nothing draws nothing).</summary>
        protected virtual Image GetIcon(TreeNodeAdv node)
        {
            return GetValue(node) as Image;
        }

        public override Size MeasureSize(TreeNodeAdv node, Graphics g)
        {
            var img = GetIcon(node);
            return img == null ? new Size(IconSize + LeftMargin, IconSize) : new Size(img.Width + LeftMargin, img.Height);
        }

        public override void Draw(TreeNodeAdv node, Graphics g, Rectangle bounds, bool selected)
        {
            var img = GetIcon(node);
            if (img == null) return;
            var r = Align(bounds, img.Size);
            g.DrawImage(img, r);
        }
    }
}
