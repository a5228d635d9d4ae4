// Replacement for the maker's controls library (EDSL.Controls): Tree.NodeControls.BaseTextControl, a node control that shows its value as text.
using System.Drawing;
using System.Windows.Forms;

namespace EDSL.Controls.Tree.NodeControls
{
    public abstract class BaseTextControl : EditableControl
    {
        public StringTrimming Trimming { get; set; } = StringTrimming.None;

        public HorizontalAlignment TextAlign { get; set; } = HorizontalAlignment.Left;

        public Font Font { get; set; }

        /// <summary>The text shown for <paramref name="node"/>.</summary>
        public virtual string GetLabel(TreeNodeAdv node)
        {
            var v = GetValue(node);
            return v == null ? "" : v.ToString();
        }

        public override Size MeasureSize(TreeNodeAdv node, Graphics g)
        {
            var s = g.MeasureString(GetLabel(node), FontOf(node)).ToSize();
            return new Size(s.Width + LeftMargin + 2, s.Height);
        }

        public override void Draw(TreeNodeAdv node, Graphics g, Rectangle bounds, bool selected)
        {
            var font = FontOf(node);
            var r = new Rectangle(bounds.X + LeftMargin, bounds.Y, System.Math.Max(0, bounds.Width - LeftMargin), bounds.Height);
            using (var sf = new StringFormat(StringFormatFlags.NoWrap))
            {
                sf.Trimming = Trimming;
                sf.Alignment = TextAlign == HorizontalAlignment.Right ? StringAlignment.Far : TextAlign == HorizontalAlignment.Center ? StringAlignment.Center : StringAlignment.Near;
                sf.LineAlignment = VerticalAlign == VerticalAlignment.Top ? StringAlignment.Near : VerticalAlign == VerticalAlignment.Bottom ? StringAlignment.Far : StringAlignment.Center;
                using (var b = new SolidBrush(selected ? SystemColors.HighlightText : !node.TextColor.IsEmpty ? node.TextColor : (node.Tree?.ForeColor ?? SystemColors.ControlText)))
                    g.DrawString(GetLabel(node), font, b, r, sf);
            }
        }

        private Font FontOf(TreeNodeAdv node)
        {
            return Font ?? node?.Tree?.Font ?? Control.DefaultFont;
        }

        protected override Control CreateEditor(TreeNodeAdv node)
        {
            var tb = CreateTextBox();
            tb.Text = GetLabel(node);
            tb.TextAlign = TextAlign;
            tb.SelectAll();
            return tb;
        }

        protected virtual TextBox CreateTextBox() { return new TextBox(); }

        protected override void DoApplyChanges(TreeNodeAdv node, Control editor)
        {
            SetValue(node, ((TextBox)editor).Text);
        }
    }
}
