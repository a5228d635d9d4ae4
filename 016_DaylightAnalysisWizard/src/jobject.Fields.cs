using DaylightAnalysis;

namespace DaylightAnalysisWizard
{
    public abstract partial class jobject
    {
        /// <summary>The job's own copy of a model, closed and deleted by close().</summary>
        protected T3DDocument t3dDocumentField;

        protected DaylightCalculationSettings settingsField;
    }
}
