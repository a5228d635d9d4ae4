// Replacement for the maker's controls library (EDSL.Controls): Tree.NodeControls.EditableControl, a node control edited in place by an editor placed over the cell.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace EDSL.Controls.Tree.NodeControls
{
    public abstract class EditableControl : InteractiveControl
    {
        private Control editor;
        private TreeNodeAdv editNode;
        private bool applying;

        /// <summary>A single click starts editing (else a click on the row already selected, or F2).</summary>
        public bool EditOnClick { get; set; }

        public event EventHandler EditorShowing;
        public event EventHandler EditorHided;
        public event EventHandler ChangesApplied;

        /// <summary>The node being edited, or Nothing.</summary>
        public TreeNodeAdv EditNode { get { return editNode; } }

        protected abstract Control CreateEditor(TreeNodeAdv node);

        /// <summary>Writes the editor's value into the node.</summary>
        protected abstract void DoApplyChanges(TreeNodeAdv node, Control editor);

        internal override bool OnClick(TreeNodeAdv node, bool wasSelected, Rectangle bounds)
        {
            if (!EditEnabled || !(EditOnClick || wasSelected)) return false;
            BeginEdit(node);
            return true;
        }

        /// <summary>Starts editing the tree's current node.</summary>
        public void BeginEdit()
        {
            if (Parent?.CurrentNode != null) BeginEdit(Parent.CurrentNode);
        }

        public void BeginEdit(TreeNodeAdv node)
        {
            var tree = Parent;
            if (tree == null || node == null || !EditEnabled) return;
            tree.EndEditing(true);
            var bounds = tree.GetControlBounds(node, this);
            if (bounds.IsEmpty) return;
            EditorShowing?.Invoke(this, EventArgs.Empty);
            editNode = node;
            editor = CreateEditor(node);
            editor.Bounds = new Rectangle(bounds.X, bounds.Y, Math.Max(bounds.Width, 40), Math.Max(bounds.Height, editor.PreferredSize.Height));
            editor.KeyDown += EditorKeyDown;
            editor.Leave += (s, e) => EndEdit(true);
            tree.ShowEditor(editor, this);
            editor.Focus();
        }

        /// <summary>Closes the editor; with <paramref name="applyChanges"/> its value goes into the node first.</summary>
        public void EndEdit(bool applyChanges)
        {
            if (editor == null || applying) return;
            applying = true;
            var ed = editor;
            var node = editNode;
            try
            {
                if (applyChanges)
                {
                    try
                    {
                        DoApplyChanges(node, ed);
                        ChangesApplied?.Invoke(this, EventArgs.Empty);
                    }
                    catch (Exception ex) when (ex is FormatException || ex is ArgumentException || ex is OverflowException || ex is InvalidCastException)
                    {
                        // a value that does not fit the property is dropped, the node keeps its old value
                    }
                }
            }
            finally
            {
                editor = null;
                editNode = null;
                Parent?.HideEditor(ed);
                applying = false;
                EditorHided?.Invoke(this, EventArgs.Empty);
            }
        }

        private void EditorKeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter) { e.Handled = true; e.SuppressKeyPress = true; EndEdit(true); }
            else if (e.KeyCode == Keys.Escape) { e.Handled = true; e.SuppressKeyPress = true; EndEdit(false); }
        }
    }
}
