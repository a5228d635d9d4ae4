/*
 * Defines an exception type that derives from Exception and has the four standard constructors,
 * each passing its arguments straight to the base class; the protected one rebuilds an instance
 * from serialized data.
 */
using System;

namespace WindowSunDurationCalculator.Analysis
{
    [Serializable]
    class InvalidArgumentException : Exception
    {
        public InvalidArgumentException()
        {
        }

        public InvalidArgumentException(string message) : base(message)
        {
        }

        public InvalidArgumentException(string message, Exception innerException) : base(message, innerException)
        {
        }

        protected InvalidArgumentException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
        {
        }
    }
}
