namespace LEEDSpreadsheetTool
{
    /// <summary>
    /// The ASHRAE 90.1 Appendix G baseline system types, numbered as the baseline data gives them (1 to 10).
    /// </summary>
    public enum BaselineSystemTypes
    {
        System1_PTAC = 1,
        System2_PTHP = 2,
        System3_PSZ_AC = 3,
        System4_PSZ_HP = 4,
        System5_PackagedVAV = 5,
        System6_PackagedVAVPFP = 6,
        System7_VAV = 7,
        System8_VAVPFP = 8,
        System9_HVAC = 9,
        System10_HVAC = 10
    }
}
