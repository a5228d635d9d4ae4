// Replacement for SpreadsheetLight: SLAlignment, the alignment part of an SLStyle.
using ClosedXML.Excel;
using DocumentFormat.OpenXml.Spreadsheet;

namespace SpreadsheetLight
{
    /// <summary>
    /// Only horizontal alignment and text rotation are kept here, while SpreadsheetLight's
    /// SLAlignment also has vertical alignment, text wrapping and indent.
    /// </summary>
    public class SLAlignment
    {
        private HorizontalAlignmentValues? _horizontal;
        private int? _rotation;

        public HorizontalAlignmentValues Horizontal
        {
            get { return _horizontal ?? HorizontalAlignmentValues.General; }
            set { _horizontal = value; }
        }

        public int TextRotation
        {
            get { return _rotation ?? 0; }
            set { _rotation = value; }
        }

        internal void ApplyTo(IXLAlignment alignment)
        {
            if (_horizontal.HasValue)
            {
                HorizontalAlignmentValues h = _horizontal.Value;
                if (h == HorizontalAlignmentValues.Center) alignment.Horizontal = XLAlignmentHorizontalValues.Center;
                else if (h == HorizontalAlignmentValues.Left) alignment.Horizontal = XLAlignmentHorizontalValues.Left;
                else if (h == HorizontalAlignmentValues.Right) alignment.Horizontal = XLAlignmentHorizontalValues.Right;
                else if (h == HorizontalAlignmentValues.Justify) alignment.Horizontal = XLAlignmentHorizontalValues.Justify;
                else if (h == HorizontalAlignmentValues.Fill) alignment.Horizontal = XLAlignmentHorizontalValues.Fill;
                else if (h == HorizontalAlignmentValues.CenterContinuous) alignment.Horizontal = XLAlignmentHorizontalValues.CenterContinuous;
                else if (h == HorizontalAlignmentValues.Distributed) alignment.Horizontal = XLAlignmentHorizontalValues.Distributed;
                else alignment.Horizontal = XLAlignmentHorizontalValues.General;
            }
            if (_rotation.HasValue) alignment.TextRotation = _rotation.Value;
        }
    }
}
