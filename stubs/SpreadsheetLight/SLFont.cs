// Replacement for SpreadsheetLight: SLFont, the font part of an SLStyle.
using System.Drawing;
using ClosedXML.Excel;

namespace SpreadsheetLight
{
    public class SLFont
    {
        public bool? Bold { get; set; }
        public string FontName { get; set; }
        internal Color? FontColor { get; set; }

        internal void ApplyTo(IXLFont font)
        {
            if (Bold.HasValue) font.Bold = Bold.Value;
            if (FontName != null) font.FontName = FontName;
            if (FontColor.HasValue) font.FontColor = XLColor.FromColor(FontColor.Value);
        }
    }
}
