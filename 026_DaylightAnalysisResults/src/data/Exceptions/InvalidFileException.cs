using System;


namespace DaylightAnalysisResults.data.Exceptions
{
    /// <summary>
    /// Thrown by the document when an invalid file is attempted to be opened
    /// </summary>
    public class InvalidFileException : Exception
    {
        /// <summary>
        /// Default constructor
        /// </summary>
        public InvalidFileException()
        {
        }
        /// <summary>
        /// Allows a message to be passed up
        /// </summary>
        /// <param name="message">The message to be exposed to the client</param>
        public InvalidFileException(string message)
            : base(message)
        {
        }
    }
}
