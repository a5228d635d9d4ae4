namespace DaylightAnalysis.BaseTypes
{
    /// <summary>How a persistence call treats its session: open it, keep it, close it, or both.</summary>
    public enum SessionAction
    {
        Begin,
        BeginOrContinue,
        End,
        BeginAndEnd
    }
}
