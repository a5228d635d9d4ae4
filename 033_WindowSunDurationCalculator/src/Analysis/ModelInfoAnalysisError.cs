using System.Linq;

namespace WindowSunDurationCalculator.Analysis
{
    /// <summary>
    /// Captures an error or warning from the model info analysis
    /// </summary>
    public class ModelInfoAnalysisError
    {
        /// <summary>
        /// This error/warning message
        /// </summary>
        public string Message { get; private set; }

        /// <summary>
        /// True if this is an error
        /// </summary>
        public bool IsFatal { get; private set; }

        /// <summary>
        /// Initialise an error or warning message
        /// </summary>
        /// <param name="msg">The error message (or descriptor)</param>
        /// <param name="fatal">True if this is an error</param>
        public ModelInfoAnalysisError(string msg, bool fatal)
        {
            // Fixed after construction. IsFatal is false for warnings, such as a single window
            // that could not be read.
            Message = msg;
            IsFatal = fatal;
        }
    }
}
