/*
 * Internal exception that carries only a message string, passed unchanged to the base Exception.
 */
using DaylightAnalysisWizard.job_objects;
using System;

namespace DaylightAnalysisWizard.Exceptions
{
    internal class KnownProblemException : Exception
    {
        #region Constructors

        public KnownProblemException(String msg)
            : base(msg)
        { }

        #endregion
    }
}
