// Replacement for the maker's controls library (EDSL.Controls): Tree.NodeControls.NodeCheckBox, shows a Boolean or CheckState property as a check box that a click toggles.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace EDSL.Controls.Tree.NodeControls
{
    public class NodeCheckBox : InteractiveControl
    {
        private const int BoxSize = 13;

        public NodeCheckBox() { }
        public NodeCheckBox(string propertyName) { DataPropertyName = propertyName; }

        public bool ThreeState { get; set; }

        public event EventHandler<TreePathEventArgs> CheckStateChanged;

        public CheckState GetCheckState(TreeNodeAdv node)
        {
            var v = GetValue(node);
            if (v is CheckState cs) return cs;
            if (v is bool b) return b ? CheckState.Checked : CheckState.Unchecked;
            return CheckState.Unchecked;
        }

        public void SetCheckState(TreeNodeAdv node, CheckState value)
        {
            var t = GetPropertyType(node);
            if (t == typeof(bool)) SetValue(node, value != CheckState.Unchecked);
            else SetValue(node, value);
            CheckStateChanged?.Invoke(this, new TreePathEventArgs(node.Tree?.GetPath(node)));
        }

        public override Size MeasureSize(TreeNodeAdv node, Graphics g)
        {
            return new Size(BoxSize + LeftMargin + 2, BoxSize);
        }

        public override void Draw(TreeNodeAdv node, Graphics g, Rectangle bounds, bool selected)
        {
            if (GetPropertyType(node) == null) return;
            var r = Align(bounds, new Size(BoxSize, BoxSize));
            var state = GetCheckState(node);
            ButtonState bs = state == CheckState.Checked ? ButtonState.Checked : ButtonState.Normal;
            if (!EditEnabled) bs |= ButtonState.Inactive;
            ControlPaint.DrawCheckBox(g, r, bs);
            if (state == CheckState.Indeterminate) g.FillRectangle(Brushes.Gray, r.X + 3, r.Y + 3, r.Width - 6, r.Height - 6);
        }

        internal override bool OnClick(TreeNodeAdv node, bool wasSelected, Rectangle bounds)
        {
            if (!EditEnabled || GetPropertyType(node) == null) return false;
            var state = GetCheckState(node);
            CheckState next;
            if (state == CheckState.Unchecked) next = CheckState.Checked;
            else if (state == CheckState.Checked && ThreeState) next = CheckState.Indeterminate;
            else next = CheckState.Unchecked;
            SetCheckState(node, next);
            return true;
        }
    }
}
