// Stand-in for the maker's controls library (EDSL.Controls): UITextBoxLib.UITextBox, imported by a caller that calls none of its members.
using System.Windows.Forms;

namespace EDSL.Controls.UITextBoxLib
{
    public class UITextBox : TextBox
    {
    }
}
