// Replacement for SpreadsheetLight: SLRstType, a piece of (rich) text such as a chart title.
namespace SpreadsheetLight
{
    public class SLRstType
    {
        private string _text = "";

        public void SetText(string Text) { _text = Text ?? ""; }

        internal string ToPlainString() { return _text; }
    }
}
