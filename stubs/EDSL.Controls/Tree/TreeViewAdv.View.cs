// Replacement for the maker's controls library (EDSL.Controls): Tree.TreeViewAdv's drawing, scrolling, mouse, keyboard and in-place editing.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using EDSL.Controls.Tree.NodeControls;

namespace EDSL.Controls.Tree
{
    public partial class TreeViewAdv
    {
        private const int Indent = 16;
        private const int HeaderHeight = 20;
        /// <summary>
        /// Only a vertical scroll bar exists here, so rows or columns wider than the control are
        /// cut off at the right edge; the library's tree also shows a horizontal scroll bar when
        /// the content is wider than the control.
        /// </summary>
        private readonly VScrollBar vScroll = new VScrollBar();
        private readonly ToolTip toolTip = new ToolTip();
        private List<TreeNodeAdv> rows;
        private Control editorControl;
        private EditableControl editingControl;
        private TreeNodeAdv editNodeOwner;
        private Point mouseDownPoint;
        private TreeNodeAdv mouseDownNode;
        private bool mouseDownWasSelected;
        private bool dragStarted;
        private TreeColumn resizingColumn;
        private int resizeStartX, resizeStartWidth;
        private string lastToolTip;

        private void InitView()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw |
                     ControlStyles.UserPaint | ControlStyles.Selectable, true);
            BackColor = SystemColors.Window;
            vScroll.Dock = DockStyle.Right;
            vScroll.ValueChanged += (s, e) => Invalidate();
            Controls.Add(vScroll);
        }

        private int HeaderSize { get { return UseColumns ? HeaderHeight : 0; } }

        private List<TreeNodeAdv> Rows
        {
            get
            {
                if (rows == null)
                {
                    rows = new List<TreeNodeAdv>();
                    AddRows(root);
                }
                return rows;
            }
        }

        private void AddRows(TreeNodeAdv parent)
        {
            foreach (var n in parent.ChildList)
            {
                rows.Add(n);
                if (n.IsExpanded) AddRows(n);
            }
        }

        /// <summary>Marks the rows for recounting and redraws (held back between BeginUpdate and EndUpdate).</summary>
        internal void OnLayoutChanged()
        {
            rows = null;
            if (updateCount > 0) return;
            UpdateScrollBar();
            Invalidate();
        }

        private int VisibleRowCount { get { return Math.Max(1, (ClientSize.Height - HeaderSize) / RowHeight); } }

        private void UpdateScrollBar()
        {
            int count = Rows.Count;
            vScroll.LargeChange = VisibleRowCount;
            vScroll.Maximum = Math.Max(0, count - 1);
            vScroll.Visible = count > VisibleRowCount;
            if (!vScroll.Visible) vScroll.Value = 0;
            else if (vScroll.Value > count - VisibleRowCount) vScroll.Value = Math.Max(0, count - VisibleRowCount);
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            UpdateScrollBar();
        }

        private int FirstRow { get { return vScroll.Visible ? vScroll.Value : 0; } }

        private int ContentWidth { get { return ClientSize.Width - (vScroll.Visible ? vScroll.Width : 0); } }

        internal int RowIndexOf(TreeNodeAdv node) { return Rows.IndexOf(node); }

        internal Rectangle GetRowBounds(int rowIndex)
        {
            return new Rectangle(0, HeaderSize + (rowIndex - FirstRow) * RowHeight, ContentWidth, RowHeight);
        }

        /// <summary>The row at a point in client coordinates, or Nothing.</summary>
        public TreeNodeAdv GetNodeAt(Point point)
        {
            if (point.Y < HeaderSize) return null;
            int i = FirstRow + (point.Y - HeaderSize) / RowHeight;
            return i >= 0 && i < Rows.Count ? Rows[i] : null;
        }

        /// <summary>Scrolls so that the row shows.</summary>
        public void EnsureVisible(TreeNodeAdv node)
        {
            for (var p = node?.Parent; p != null && p != root; p = p.Parent) if (!p.IsExpanded) { p.SetExpandedFlag(true); rows = null; }
            if (rows == null) OnLayoutChanged();
            int i = RowIndexOf(node);
            if (i < 0 || !vScroll.Visible) return;
            if (i < vScroll.Value) vScroll.Value = i;
            else if (i >= vScroll.Value + VisibleRowCount) vScroll.Value = Math.Min(vScroll.Maximum, i - VisibleRowCount + 1);
        }

        private IEnumerable<TreeColumn> VisibleColumns { get { return Columns.Where(c => c.IsVisible); } }

        private int ColumnLeft(TreeColumn column)
        {
            int x = 0;
            foreach (var c in VisibleColumns) { if (c == column) return x; x += c.Width; }
            return -1;
        }

        /// <summary>Where each node control of the row draws, in client coordinates.</summary>
        internal List<KeyValuePair<NodeControl, Rectangle>> GetControlLayout(TreeNodeAdv node, Rectangle row)
        {
            var list = new List<KeyValuePair<NodeControl, Rectangle>>();
            int indentX = node.Level * Indent + (ShowPlusMinus ? Indent : 4);
            using (var g = CreateGraphics())
            {
                if (UseColumns && Columns.Count > 0)
                {
                    var first = VisibleColumns.FirstOrDefault();
                    foreach (var col in VisibleColumns)
                    {
                        int x = ColumnLeft(col), right = x + col.Width;
                        if (col == first) x += indentX;
                        var controls = NodeControls.Where(c => c.ParentColumn == col || (c.ParentColumn == null && col == first)).ToList();
                        for (int i = 0; i < controls.Count; i++)
                        {
                            int w = i == controls.Count - 1 ? right - x : Math.Min(right - x, controls[i].MeasureSize(node, g).Width);
                            if (w > 0) list.Add(new KeyValuePair<NodeControl, Rectangle>(controls[i], new Rectangle(x, row.Y, w, row.Height)));
                            x += Math.Max(0, w);
                        }
                    }
                }
                else
                {
                    int x = indentX;
                    for (int i = 0; i < NodeControls.Count; i++)
                    {
                        var c = NodeControls[i];
                        int w = i == NodeControls.Count - 1 ? Math.Max(c.MeasureSize(node, g).Width, row.Right - x) : c.MeasureSize(node, g).Width;
                        list.Add(new KeyValuePair<NodeControl, Rectangle>(c, new Rectangle(x, row.Y, w, row.Height)));
                        x += w;
                    }
                }
            }
            return list;
        }

        internal Rectangle GetControlBounds(TreeNodeAdv node, NodeControl control)
        {
            EnsureVisible(node);
            int i = RowIndexOf(node);
            if (i < 0) return Rectangle.Empty;
            return GetControlLayout(node, GetRowBounds(i)).Where(p => p.Key == control).Select(p => p.Value).FirstOrDefault();
        }

        private NodeControl GetControlAt(TreeNodeAdv node, Point p, out Rectangle bounds)
        {
            bounds = Rectangle.Empty;
            int i = RowIndexOf(node);
            if (i < 0) return null;
            foreach (var pair in GetControlLayout(node, GetRowBounds(i)))
                if (pair.Value.Contains(p)) { bounds = pair.Value; return pair.Key; }
            return null;
        }

        #region painting
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var g = e.Graphics;
            int width = ContentWidth;
            int first = FirstRow, last = Math.Min(Rows.Count, first + VisibleRowCount + 1);
            using (var linePen = new Pen(LineColor))
            {
                for (int i = first; i < last; i++)
                {
                    var node = Rows[i];
                    var row = GetRowBounds(i);
                    var layout = GetControlLayout(node, row);
                    if (node.IsSelected)
                    {
                        int x0 = FullRowSelect || layout.Count == 0 ? 0 : layout[0].Value.X;
                        g.FillRectangle(Focused ? SystemBrushes.Highlight : SystemBrushes.ControlLight, x0, row.Y, width - x0, row.Height);
                    }
                    // Tree lines are only a short horizontal tick on rows with no expand box, and
                    // no vertical lines join siblings or levels; the library's tree draws full
                    // connecting lines.
                    int glyphX = node.Level * Indent;
                    if (ShowPlusMinus && node.ChildList.Count > 0)
                    {
                        var box = new Rectangle(glyphX + 4, row.Y + (row.Height - 9) / 2, 8, 8);
                        g.FillRectangle(SystemBrushes.Window, box);
                        g.DrawRectangle(linePen, box);
                        g.DrawLine(Pens.Black, box.X + 2, box.Y + 4, box.Right - 2, box.Y + 4);
                        if (!node.IsExpanded) g.DrawLine(Pens.Black, box.X + 4, box.Y + 2, box.X + 4, box.Bottom - 2);
                    }
                    else if (ShowLines && node.Level > 0)
                        g.DrawLine(linePen, glyphX + 8, row.Y + row.Height / 2, glyphX + Indent, row.Y + row.Height / 2);
                    foreach (var pair in layout)
                    {
                        if (editorControl != null && editNodeOwner == node && pair.Key == editingControl) continue;
                        var clip = g.Clip;
                        g.SetClip(pair.Value, System.Drawing.Drawing2D.CombineMode.Intersect);
                        pair.Key.Draw(node, g, pair.Value, node.IsSelected && Focused && (FullRowSelect || true));
                        g.Clip = clip;
                    }
                    if (HighlightDropPosition && DropPosition.Node == node)
                    {
                        using (var p = new Pen(DragDropMarkColor, 2))
                        {
                            if (DropPosition.Position == NodePosition.Inside) g.DrawRectangle(p, row.X + 1, row.Y + 1, width - 3, row.Height - 2);
                            else
                            {
                                int y = DropPosition.Position == NodePosition.Before ? row.Y : row.Bottom - 1;
                                g.DrawLine(p, 0, y, width, y);
                            }
                        }
                    }
                }
            }
            if (UseColumns) PaintHeader(g, width);
        }

        private void PaintHeader(Graphics g, int width)
        {
            g.FillRectangle(SystemBrushes.Control, 0, 0, width, HeaderHeight);
            int x = 0;
            foreach (var c in VisibleColumns)
            {
                var r = new Rectangle(x, 0, c.Width, HeaderHeight);
                ControlPaint.DrawBorder3D(g, r, Border3DStyle.Etched);
                TextRenderer.DrawText(g, c.Header, Font, new Rectangle(r.X + 3, r.Y, r.Width - 14, r.Height), ForeColor,
                    TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
                if (c.SortOrder != SortOrder.None)
                {
                    int ax = r.Right - 10, ay = r.Y + HeaderHeight / 2;
                    var pts = c.SortOrder == SortOrder.Ascending
                        ? new[] { new Point(ax - 3, ay + 2), new Point(ax + 3, ay + 2), new Point(ax, ay - 2) }
                        : new[] { new Point(ax - 3, ay - 2), new Point(ax + 3, ay - 2), new Point(ax, ay + 2) };
                    g.FillPolygon(Brushes.Gray, pts);
                }
                x += c.Width;
            }
        }
        #endregion

        #region mouse and keys
        private TreeColumn ColumnAt(int x, out bool onEdge)
        {
            onEdge = false;
            int left = 0;
            foreach (var c in VisibleColumns)
            {
                int right = left + c.Width;
                if (Math.Abs(x - right) <= 3) { onEdge = true; return c; }
                if (x >= left && x < right) return c;
                left = right;
            }
            return null;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            Focus();
            EndEditing(true);
            base.OnMouseDown(e);
            mouseDownPoint = e.Location;
            mouseDownNode = null;
            dragStarted = false;
            if (UseColumns && e.Y < HeaderHeight)
            {
                bool edge;
                var col = ColumnAt(e.X, out edge);
                if (col != null && edge && e.Button == MouseButtons.Left)
                {
                    resizingColumn = col; resizeStartX = e.X; resizeStartWidth = col.Width;
                }
                else if (col != null && e.Button == MouseButtons.Left) ColumnClicked?.Invoke(this, new TreeColumnEventArgs(col));
                return;
            }
            var node = GetNodeAt(e.Location);
            if (node == null)
            {
                if (e.Button == MouseButtons.Left && ModifierKeys == Keys.None) ClearSelection();
                return;
            }
            int glyphX = node.Level * Indent;
            if (ShowPlusMinus && node.ChildList.Count > 0 && e.X >= glyphX && e.X < glyphX + Indent && e.Button == MouseButtons.Left)
            {
                node.IsExpanded = !node.IsExpanded;
                return;
            }
            mouseDownNode = node;
            mouseDownWasSelected = node.IsSelected && selection.Count == 1;
            if (e.Button == MouseButtons.Left || !node.IsSelected) SelectByClick(node, ModifierKeys, e.Button);
            CurrentNode = node;
        }

        private void SelectByClick(TreeNodeAdv node, Keys modifiers, MouseButtons button)
        {
            bool multi = SelectionMode != TreeSelectionMode.Single;
            if (multi && (modifiers & Keys.Control) != 0 && button == MouseButtons.Left)
            {
                node.IsSelected = !node.IsSelected;
            }
            else if (multi && (modifiers & Keys.Shift) != 0 && CurrentNode != null && button == MouseButtons.Left)
            {
                int a = RowIndexOf(CurrentNode), b = RowIndexOf(node);
                if (a < 0) a = b;
                BeginUpdate();
                ClearSelection();
                for (int i = Math.Min(a, b); i <= Math.Max(a, b); i++)
                {
                    var n = Rows[i];
                    if (SelectionMode == TreeSelectionMode.MultiSameParent && n.Parent != node.Parent) continue;
                    n.IsSelected = true;
                }
                EndUpdate();
                return;
            }
            else if (node.IsSelected && selection.Count > 1 && button == MouseButtons.Left)
            {
                // kept for a drag of the whole selection; a plain click without a drag selects the row alone on mouse up
                return;
            }
            else
            {
                BeginUpdate();
                ClearSelection();
                node.IsSelected = true;
                EndUpdate();
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (resizingColumn != null)
            {
                resizingColumn.Width = Math.Max(5, resizeStartWidth + e.X - resizeStartX);
                return;
            }
            if (UseColumns && e.Y < HeaderHeight)
            {
                bool edge;
                ColumnAt(e.X, out edge);
                Cursor = edge ? Cursors.VSplit : Cursors.Default;
                var col = ColumnAt(e.X, out edge);
                SetToolTip(col?.TooltipText);
                return;
            }
            Cursor = Cursors.Default;
            if (e.Button == MouseButtons.Left && mouseDownNode != null && !dragStarted)
            {
                var drag = SystemInformation.DragSize;
                if (Math.Abs(e.X - mouseDownPoint.X) > drag.Width / 2 || Math.Abs(e.Y - mouseDownPoint.Y) > drag.Height / 2)
                {
                    dragStarted = true;
                    OnItemDrag(e.Button, selection.ToArray());
                }
                return;
            }
            var node = GetNodeAt(e.Location);
            string tip = null;
            if (node != null)
            {
                Rectangle b;
                var ctl = GetControlAt(node, e.Location, out b);
                if (ctl != null)
                {
                    if (DefaultToolTipProvider != null) tip = DefaultToolTipProvider.GetToolTip(node, ctl);
                    else if (ShowNodeToolTips && ctl is BaseTextControl) tip = ((BaseTextControl)ctl).GetLabel(node);
                }
            }
            SetToolTip(tip);
        }

        private void SetToolTip(string tip)
        {
            if (tip == lastToolTip) return;
            lastToolTip = tip;
            toolTip.SetToolTip(this, tip ?? "");
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            resizingColumn = null;
            var node = GetNodeAt(e.Location);
            if (e.Button == MouseButtons.Left && node != null && node == mouseDownNode && !dragStarted)
            {
                if (selection.Count > 1 && (ModifierKeys & (Keys.Control | Keys.Shift)) == 0 && node.IsSelected)
                {
                    BeginUpdate();
                    ClearSelection();
                    node.IsSelected = true;
                    EndUpdate();
                }
                Rectangle bounds;
                var ctl = GetControlAt(node, e.Location, out bounds);
                if (ctl != null && (ModifierKeys & (Keys.Control | Keys.Shift)) == 0) ctl.OnClick(node, mouseDownWasSelected, bounds);
            }
            mouseDownNode = null;
            base.OnMouseUp(e);
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            var node = GetNodeAt(e.Location);
            if (node == null) return;
            Rectangle b;
            NodeMouseClick?.Invoke(this, new TreeNodeAdvMouseEventArgs(e, node, GetControlAt(node, e.Location, out b)));
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            var node = GetNodeAt(e.Location);
            if (node == null) return;
            Rectangle b;
            var args = new TreeNodeAdvMouseEventArgs(e, node, GetControlAt(node, e.Location, out b));
            NodeMouseDoubleClick?.Invoke(this, args);
            if (!args.Handled && e.Button == MouseButtons.Left && node.ChildList.Count > 0 && editorControl == null) node.IsExpanded = !node.IsExpanded;
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if (!vScroll.Visible) return;
            int v = vScroll.Value - Math.Sign(e.Delta) * SystemInformation.MouseWheelScrollLines;
            vScroll.Value = Math.Max(0, Math.Min(Math.Max(0, Rows.Count - VisibleRowCount), v));
        }

        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Up: case Keys.Down: case Keys.Left: case Keys.Right: return true;
            }
            return base.IsInputKey(keyData);
        }

        /// <summary>
        /// Only Up, Down, Left, Right and F2 are handled, and the arrows ignore Shift and Control;
        /// the library's tree also moves with Home, End, Page Up and Page Down and extends a
        /// multi-row selection with Shift.
        /// </summary>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled || Rows.Count == 0) return;
            var cur = CurrentNode ?? SelectedNode;
            int i = cur == null ? -1 : RowIndexOf(cur);
            switch (e.KeyCode)
            {
                case Keys.Down: if (i < Rows.Count - 1) SelectedNode = Rows[i + 1]; break;
                case Keys.Up: if (i > 0) SelectedNode = Rows[i - 1]; else if (i < 0) SelectedNode = Rows[0]; break;
                case Keys.Right: if (cur != null && cur.ChildList.Count > 0) cur.Expand(); break;
                case Keys.Left:
                    if (cur != null && cur.IsExpanded) cur.Collapse();
                    else if (cur?.Parent != null && cur.Parent != root) SelectedNode = cur.Parent;
                    break;
                case Keys.F2:
                    if (cur != null)
                    {
                        var ed = NodeControls.OfType<EditableControl>().FirstOrDefault(c => c.EditEnabled);
                        ed?.BeginEdit(cur);
                    }
                    break;
            }
        }

        protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); Invalidate(); }
        protected override void OnLostFocus(EventArgs e) { base.OnLostFocus(e); Invalidate(); }
        #endregion

        #region editor hosting
        internal void ShowEditor(Control editor, EditableControl owner)
        {
            editorControl = editor;
            editingControl = owner;
            editNodeOwner = owner.EditNode;
            Controls.Add(editor);
            editor.BringToFront();
            Invalidate();
        }

        internal void HideEditor(Control editor)
        {
            if (editorControl == editor) { editorControl = null; editingControl = null; editNodeOwner = null; }
            Controls.Remove(editor);
            editor.Dispose();
            Invalidate();
            if (!Focused && CanFocus) Focus();
        }

        /// <summary>Closes an open editor, applying its value or not.</summary>
        internal void EndEditing(bool apply)
        {
            editingControl?.EndEdit(apply);
        }
        #endregion
    }
}
