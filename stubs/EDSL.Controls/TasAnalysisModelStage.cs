// Stand-in for the maker's controls library (EDSL.Controls): TasAnalysisModelStage, the stage a host analysis-model refresh reports (the message's wParam; no name is used by the callers).
namespace EDSL.Controls
{
    public enum TasAnalysisModelStage
    {
    }
}
