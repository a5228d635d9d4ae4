using System.Linq;

namespace TasGenOpt.GenIniFile
{
    /// <summary>
    /// Enumerates the different types of files managed by TOM
    /// </summary>
    public enum GenFileType
    {
        /// <summary>
        /// File containing variables to replace in simulation executable input files. 
        /// </summary>
        Template,
        /// <summary>
        /// Input file containing template variables replaced with a current value of design variables in an optimization process.
        /// </summary>
        Input,
        /// <summary>
        /// Log file contaning results of simulation executable after an iteration in optimization process.
        /// </summary>
        Log,
        /// <summary>
        /// Output file containing information the user wants to extract from a log file.
        /// </summary>
        Output,
        /// <summary>
        /// File containing the user's choice of optimization algorithms and settings, as well as design variables.
        /// </summary>
        Configuration
    }
}
