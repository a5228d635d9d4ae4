// Replacement for SpreadsheetLight: SLStyle, the cell style callers build (number format, font, alignment, borders).
using System.Drawing;
using ClosedXML.Excel;

namespace SpreadsheetLight
{
    public class SLStyle
    {
        public string FormatCode { get; set; }
        public SLFont Font { get; } = new SLFont();
        public SLAlignment Alignment { get; } = new SLAlignment();
        public SLBorder Border { get; } = new SLBorder();

        public void SetFontBold(bool IsBold) { Font.Bold = IsBold; }

        public void SetFontColor(Color FontColor) { Font.FontColor = FontColor; }

        /// <summary>Hands the parts that were set on to a ClosedXML style.</summary>
        internal void ApplyTo(IXLStyle style)
        {
            if (FormatCode != null) style.NumberFormat.Format = FormatCode;
            Font.ApplyTo(style.Font);
            Alignment.ApplyTo(style.Alignment);
            Border.ApplyTo(style.Border);
        }
    }
}
