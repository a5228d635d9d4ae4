// Replacement for SpreadsheetLight: SLBorderProperties, one border line's style.
using System;
using ClosedXML.Excel;
using DocumentFormat.OpenXml.Spreadsheet;

namespace SpreadsheetLight
{
    public class SLBorderProperties
    {
        private BorderStyleValues? _style;

        public BorderStyleValues BorderStyle
        {
            get { return _style ?? BorderStyleValues.None; }
            set { _style = value; }
        }

        internal bool TryGet(out XLBorderStyleValues style)
        {
            style = XLBorderStyleValues.None;
            if (!_style.HasValue) return false;
            // The OpenXml names ("thin", "mediumDashed" ...) are ClosedXML's names with another case.
            XLBorderStyleValues parsed;
            if (Enum.TryParse(((DocumentFormat.OpenXml.IEnumValue)_style.Value).Value, true, out parsed)) style = parsed;
            return true;
        }
    }
}
