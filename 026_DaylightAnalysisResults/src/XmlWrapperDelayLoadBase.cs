namespace DaylightAnalysisResults
{
    /// <summary>A reference read from XML that can only be set once the item it points at has been read.</summary>
    public abstract class XmlWrapperDelayLoadBase
    {
        /// <summary>Sets the reference when it can; false while its item is not read yet.</summary>
        public abstract bool DoIt();
    }
}
