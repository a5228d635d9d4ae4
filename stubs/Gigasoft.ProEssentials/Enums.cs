// Stand-in for the ProEssentials chart controls: the enumerations with the member names the callers set.
namespace Gigasoft.ProEssentials.Enums
{
    public enum QuickStyle { None, LightShadow, LightLine, MediumLine, MediumShadow, DarkLine, DarkShadow }
    public enum RenderEngine { Gdi, GdiPlus, GDIPlus, Hybrid }
    public enum TextShadows { NoShadows, BoldText, ShadowedText, Shadows }
    public enum DataPrecision { NoDecimals, OneDecimal, TwoDecimals, ThreeDecimals }
    public enum FontSize { Large, Medium, Small }
    public enum ManualScaleControl { None, Min, Max, MinMax }
    public enum GridLineControl { Both, YAxis, XAxis, None }
    public enum ShowAxis { All, GridLines, Empty }
    public enum YearLabelType { Both, Year_of_20th_or_21st_Century }
    public enum GridStyle { Thin, Thick, Dot, Dash }
    public enum ContourLegendPrecision { NoDecimals, OneDecimal, TwoDecimals }
    public enum LegendLocation { Top, Bottom, Left, Right }
    public enum DataShadows { None, Shadows, ThreeDimensional }
    public enum GraphPlottingMethod { Line, Bar, Point, Area, PointsPlusLine }
    public enum GraphPlottingMethodII { None, PointsPlusLine, Spline, Bar }
    public enum SGraphPlottingMethod { Line, Bar, Point, PointsPlusLine, StackedBars, ContourColors, Area }
    public enum ThreeDGraphPlottingMethod { Surface, WireFrame, Bar }
    public enum BevelStyle { None, Light, Medium, Thick }
    public enum SplineBevelStyle { None, Light, Medium, Thick }
    public enum PlotGradientStyle { NoGradient, Vertical, Horizontal }
    public enum GradientBars { None, Precious }
    public enum LineType { ThinSolid, Dash, Dot, DashDot, MediumSolid, ThickSolid }
    public enum PointType { Plus, Cross, Dot, DotSolid, Square, SquareSolid, Diamond, DiamondSolid, UpTriangle, UpTriangleSolid, DownTriangle }
    public enum GraphPlusTable { Graph, Table, Both }
    public enum ZoomStyle { Ro2Not, FramedRect, Transparent }
    public enum AllowZooming { None, Horizontal, Vertical, HorzAndVert }
    public enum CursorMode { NoCursor, Point, DataCross, DataSquare }
    public enum CursorPromptStyle { None, XValue, YValue, XYValues }
    public enum MenuControl { Hide, Show, Disable }
}
