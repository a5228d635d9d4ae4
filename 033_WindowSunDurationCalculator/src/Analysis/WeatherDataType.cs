namespace WindowSunDurationCalculator.Analysis
{
    /// <summary>The radiation series of a weather year that WeatherAnalysis reads.</summary>
    public enum WeatherDataType
    {
        Global,
        Diffuse
    }
}
