namespace DaylightAnalysisWizard.ResultExtraction
{
    /// <summary>
    /// The order of members is the order extraction moves through, so new stages must go in their
    /// place in the chain.
    /// </summary>
    public enum ExtractStage
    {
        //this order should denote the extraction progress chain

        ExportTBD,
        ExportGeometry,
        ExportAPSH,
        ExportVSC,
        ExportDD,
        ExportDF,
        ExportEFZ,
        ExportPO
    }
}
