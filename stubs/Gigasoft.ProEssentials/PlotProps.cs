// Stand-in for the ProEssentials chart controls: how a chart plots its series (method typed per chart kind).
namespace Gigasoft.ProEssentials.Props
{
    /// <summary>
    /// Only Pe3do's mouse drag writes ViewingHeight and DegreeOfRotation here; painting reads none
    /// of these settings, so method, allow flags, line and point types change nothing drawn, unlike
    /// ProEssentials.
    /// </summary>
    public class PlotProps<TMethod>
    {
        public TMethod Method { get; set; }
        public Enums.GraphPlottingMethodII MethodII { get; set; }
        public PlotAllow Allow { get; } = new PlotAllow();
        public PlotOption Option { get; } = new PlotOption();
        public PlotZoomWindow ZoomWindow { get; } = new PlotZoomWindow();
        public Enums.DataShadows DataShadows { get; set; }
        public int DegreeOfRotation { get; set; }
        public int ViewingHeight { get; set; }
        public bool MarkDataPoints { get; set; }
        public int RYAxisComparisonSubsets { get; set; }
        public PeArray<Enums.LineType> SubsetLineTypes { get; } = new PeArray<Enums.LineType>();
        public PeArray<Enums.PointType> SubsetPointTypes { get; } = new PeArray<Enums.PointType>();

        public class PlotAllow
        {
            public bool Area { get; set; }
            public bool Bar { get; set; }
            public bool BestFitCurve { get; set; }
            public bool BestFitLine { get; set; }
            public bool ContourColors { get; set; }
            public bool ContourLines { get; set; }
            public bool Line { get; set; }
            public bool Point { get; set; }
            public bool PointsPlusLine { get; set; }
            public bool PointsPlusSpline { get; set; }
            public bool Ribbon { get; set; }
            public bool Spline { get; set; }
            public bool StackedData { get; set; }
            public bool Stick { get; set; }
        }

        public class PlotOption
        {
            public Enums.BevelStyle AreaBevelStyle { get; set; }
            public Enums.PlotGradientStyle AreaGradientStyle { get; set; }
            public Enums.SplineBevelStyle SplineBevelStyle { get; set; }
            public Enums.PlotGradientStyle SplineGradientStyle { get; set; }
            public bool BarGlassEffect { get; set; }
            public double BarWidth { get; set; }
            public bool FixedSpmWidth { get; set; }
            public int GradientBars { get; set; }
            public bool LineShadows { get; set; }
            public bool NullDataGaps { get; set; }
        }

        public class PlotZoomWindow
        {
            public bool Show { get; set; }
        }
    }
}
