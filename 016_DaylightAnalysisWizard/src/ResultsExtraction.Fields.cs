using CYDAFEN.ReportGenerator;

namespace DaylightAnalysisWizard
{
    static partial class ResultsExtraction
    {
        /// <summary>The TBD generated from the existing model, whose zones give the plan geometry.</summary>
        private static objTBDGen p_genObj;
    }
}
