// Replacement for the maker's controls library (EDSL.Controls): Tree.NodeControls.NodeDecimalTextBox, a NodeTextBox whose editor takes decimal numbers only.
using System.Windows.Forms;

namespace EDSL.Controls.Tree.NodeControls
{
    public class NodeDecimalTextBox : NodeTextBox
    {
        public bool AllowNegativeSign { get; set; } = true;

        protected override TextBox CreateTextBox()
        {
            return new NumericTextBox { AllowDecimalSeperator = true, AllowNegativeSign = AllowNegativeSign };
        }
    }
}
