/*
 * Carries one progress report as a text message, an integer value and an extraction stage; the
 * parameterless constructor leaves all three at their defaults.
 */
namespace DaylightAnalysisWizard.ResultExtraction
{
    public class ProgressMessage
    {
        public string Message { get; set; }
        public int Value { get; set; }
        public ExtractStage Stage { get; set; }

        public ProgressMessage()
        { }
        public ProgressMessage(string message, int value, ExtractStage stage)
        {

            Message = message;
            Value = value;
            Stage = stage;
        }
    }
}
