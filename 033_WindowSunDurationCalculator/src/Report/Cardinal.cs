namespace WindowSunDurationCalculator.Report
{
    /// <summary>The facing a window's area is summed under; Other holds the rooflights.</summary>
    public enum Cardinal
    {
        North,
        East,
        South,
        West,
        Other
    }
}
