// Stand-in for the ProEssentials chart controls: colours, fonts, legend, table, rendering and special settings.
using System.Drawing;

namespace Gigasoft.ProEssentials.Props
{
    /// <summary>
    /// Plain stores: when the stub paints it reads only Desk and SubsetColors, and none of the
    /// configure, font, legend or table settings, which ProEssentials applies to what it draws.
    /// </summary>
    public class ColorProps
    {
        public Color AxisBackColor { get; set; } = Color.White;
        public Color Desk { get; set; } = Color.White;
        public Color GraphBackground { get; set; } = Color.White;
        public Color YAxis { get; set; } = Color.Black;
        public bool BitmapGradientMode { get; set; }
        public Enums.QuickStyle QuickStyle { get; set; }
        public PeArray<Color> SubsetColors { get; } = new PeArray<Color>(Color.Empty);
    }

    public class ConfigureProps
    {
        public bool AntiAliasGraphics { get; set; }
        public bool AntiAliasText { get; set; }
        public bool CacheBmp { get; set; }
        public bool PrepareImages { get; set; }
        public Enums.RenderEngine RenderEngine { get; set; }
        public Enums.TextShadows TextShadows { get; set; }
    }

    public class FontProps
    {
        public bool Fixed { get; set; }
        public Enums.FontSize FontSize { get; set; }
        public FontItem Label { get; } = new FontItem();
        public FontItem MainTitle { get; } = new FontItem();
        public FontItem SubTitle { get; } = new FontItem();

        public class FontItem
        {
            public bool Bold { get; set; }
            public string Font { get; set; } = "Arial";
        }
    }

    public class LegendProps
    {
        public Enums.LegendLocation Location { get; set; }
        public Enums.ContourLegendPrecision ContourLegendPrecision { get; set; }
    }

    public class TableProps
    {
        public Enums.GraphPlusTable Show { get; set; }
    }

    public class SpecialProps
    {
        public int DpiX { get; set; }
        public int DpiY { get; set; }
        public int HObject { get; internal set; }
    }

    /// <summary>
    /// These switches are never consulted: Pesgo zooms and scrolls on the wheel and Pe3do turns on
    /// a left drag whatever Allow or Menu say; ProEssentials honours them.
    /// </summary>
    public class UserInterfaceProps
    {
        public UIAllow Allow { get; } = new UIAllow();
        public UICursor Cursor { get; } = new UICursor();
        public UIDialog Dialog { get; } = new UIDialog();
        public UIHotSpot HotSpot { get; } = new UIHotSpot();
        public UIMenu Menu { get; } = new UIMenu();
        public UIScrollbar Scrollbar { get; } = new UIScrollbar();

        public class UIAllow
        {
            public bool Customization { get; set; }
            public bool FocalRect { get; set; }
            public bool Popup { get; set; }
            public Enums.ZoomStyle ZoomStyle { get; set; }
            public Enums.AllowZooming Zooming { get; set; }
        }

        public class UICursor
        {
            public Enums.CursorMode Mode { get; set; }
            public bool MouseCursorControl { get; set; }
            public Enums.CursorPromptStyle PromptStyle { get; set; }
            public bool PromptTracking { get; set; }
        }

        public class UIDialog
        {
            public bool Axis { get; set; }
            public bool RandomPointsToExport { get; set; }
            public bool Style { get; set; }
            public bool Subsets { get; set; }
        }

        public class UIHotSpot
        {
            public bool Data { get; set; }
        }

        public class UIMenu
        {
            public Enums.MenuControl BorderType { get; set; }
            public Enums.MenuControl CustomizeDialog { get; set; }
            public Enums.MenuControl DataShadow { get; set; }
            public Enums.MenuControl PlotMethod { get; set; }
            public bool Show { get; set; }
        }

        public class UIScrollbar
        {
            public bool MouseDraggingX { get; set; }
            public bool MouseDraggingY { get; set; }
            public bool ScrollingHorzZoom { get; set; }
            public bool ScrollingVertZoom { get; set; }
        }
    }
}
