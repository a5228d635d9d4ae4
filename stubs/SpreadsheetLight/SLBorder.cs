// Replacement for SpreadsheetLight: SLBorder, the four cell borders of an SLStyle.
using ClosedXML.Excel;

namespace SpreadsheetLight
{
    /// <summary>
    /// Only the four sides are kept; SpreadsheetLight's SLBorder also has diagonal borders.
    /// </summary>
    public class SLBorder
    {
        public SLBorderProperties LeftBorder { get; } = new SLBorderProperties();
        public SLBorderProperties RightBorder { get; } = new SLBorderProperties();
        public SLBorderProperties TopBorder { get; } = new SLBorderProperties();
        public SLBorderProperties BottomBorder { get; } = new SLBorderProperties();

        internal void ApplyTo(IXLBorder border)
        {
            XLBorderStyleValues s;
            if (LeftBorder.TryGet(out s)) border.LeftBorder = s;
            if (RightBorder.TryGet(out s)) border.RightBorder = s;
            if (TopBorder.TryGet(out s)) border.TopBorder = s;
            if (BottomBorder.TryGet(out s)) border.BottomBorder = s;
        }
    }
}
