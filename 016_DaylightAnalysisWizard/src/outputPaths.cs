namespace DaylightAnalysisWizard
{
    /// <summary>Where each CSV and the results file are written.</summary>
    public class outputPaths
    {
        public string PathDF;
        public string PathDD;
        public string PathEFZ;
        public string PathPO;
        public string PathVSC;
        public string PathAPSH;
        public string PathResultsFile;
    }
}
