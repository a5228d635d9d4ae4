// Replacement for the maker's controls library (EDSL.Controls): Tree.NodeControls.NodeComboBox, shows a node property as text and edits it by picking from DropDownItems.
using System.Collections.Generic;
using System.Windows.Forms;

namespace EDSL.Controls.Tree.NodeControls
{
    public class NodeComboBox : BaseTextControl
    {
        public List<object> DropDownItems { get; } = new List<object>();

        public int EditorWidth { get; set; } = 100;

        protected override Control CreateEditor(TreeNodeAdv node)
        {
            var cb = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
            cb.Items.AddRange(DropDownItems.ToArray());
            var value = GetValue(node);
            int i = value == null ? -1 : DropDownItems.IndexOf(value);
            if (i < 0 && value != null) i = DropDownItems.FindIndex(o => o != null && o.ToString() == value.ToString());
            cb.SelectedIndex = i;
            cb.SelectionChangeCommitted += (s, e) => EndEdit(true);
            return cb;
        }

        protected override void DoApplyChanges(TreeNodeAdv node, Control editor)
        {
            var item = ((ComboBox)editor).SelectedItem;
            if (item != null) SetValue(node, item);
        }
    }
}
