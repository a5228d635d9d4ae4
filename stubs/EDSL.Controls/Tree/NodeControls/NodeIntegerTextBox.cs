// Replacement for the maker's controls library (EDSL.Controls): Tree.NodeControls.NodeIntegerTextBox, a NodeTextBox whose editor takes whole numbers only.
using System.Windows.Forms;

namespace EDSL.Controls.Tree.NodeControls
{
    public class NodeIntegerTextBox : NodeTextBox
    {
        public bool AllowNegativeSign { get; set; } = true;

        protected override TextBox CreateTextBox()
        {
            return new NumericTextBox { AllowDecimalSeperator = false, AllowNegativeSign = AllowNegativeSign };
        }
    }
}
