// Stand-in for the ProEssentials chart controls: axis scaling and grid settings.
namespace Gigasoft.ProEssentials.Props
{
    /// <summary>
    /// Plain stores: painting here reads only ManualScaleControlY, ManualMinY and ManualMaxY, and
    /// Pesgo's wheel moves Zoom.MinX/MaxX without changing the drawn range; ProEssentials applies
    /// these settings.
    /// </summary>
    public class GridProps
    {
        public GridConfigure Configure { get; } = new GridConfigure();
        public GridOption Option { get; } = new GridOption();
        public GridZoom Zoom { get; } = new GridZoom();
        public bool InFront { get; set; }
        public Enums.GridLineControl LineControl { get; set; }
        public Enums.GridStyle Style { get; set; }
        public int WorkingAxis { get; set; }
        public PeArray<int> MultiAxesSubsets { get; } = new PeArray<int>();
        public PeArray<int> OverlapMultiAxes { get; } = new PeArray<int>();

        public class GridConfigure
        {
            public double AutoMinMaxPadding { get; set; }
            public Enums.ManualScaleControl ManualScaleControlY { get; set; }
            public Enums.ManualScaleControl ManualScaleControlZ { get; set; }
            public double ManualMinY { get; set; }
            public double ManualMaxY { get; set; }
            public double ManualMinZ { get; set; }
            public double ManualMaxZ { get; set; }
            public double ManualXAxisLine { get; set; }
            public double ManualYAxisLine { get; set; }
            public bool XAxisWholeNumbers { get; set; }
        }

        public class GridOption
        {
            public float GridAspect { get; set; }
            public Enums.ShowAxis ShowXAxis { get; set; }
            public Enums.ShowAxis ShowYAxis { get; set; }
            public Enums.YearLabelType YearLabelType { get; set; }
        }

        public class GridZoom
        {
            public double MinX { get; set; }
            public double MaxX { get; set; }
            public bool Mode { get; set; }
        }
    }
}
