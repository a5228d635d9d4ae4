// Replacement for SpreadsheetLight: SLTitle, a chart title.
namespace SpreadsheetLight.Charts
{
    public class SLTitle
    {
        internal string Text = "";

        public void SetTitle(SLRstType RichText) { Text = RichText.ToPlainString(); }
    }
}
