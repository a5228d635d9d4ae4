// Replacement for the maker's controls library (EDSL.Controls): NumericTextBox, a text box that takes only a number.
using System.Globalization;
using System.Windows.Forms;

namespace EDSL.Controls
{
    public class NumericTextBox : TextBox
    {
        public bool AllowDecimalSeperator { get; set; } = true;
        public bool AllowNegativeSign { get; set; } = true;

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (!IsAllowed(e.KeyChar)) e.Handled = true;
        }

        /// <summary>Digits and control keys always; one decimal separator and a leading minus sign where allowed.</summary>
        private bool IsAllowed(char c)
        {
            if (char.IsDigit(c) || char.IsControl(c)) return true;
            var nf = CultureInfo.CurrentCulture.NumberFormat;
            string typed = c.ToString();
            string rest = Text.Remove(SelectionStart, SelectionLength);
            if (AllowDecimalSeperator && typed == nf.NumberDecimalSeparator)
                return !rest.Contains(nf.NumberDecimalSeparator);
            if (AllowNegativeSign && typed == nf.NegativeSign)
                return SelectionStart == 0 && !rest.Contains(nf.NegativeSign);
            return false;
        }
    }
}
