/*
 * Collects ReportParameter objects in one list so that they can be handed to the report viewer in
 * a single SetParameters call. Each addParameters overload turns its value into a string first.
 */
using System.Collections.Generic;
using Microsoft.Reporting.WinForms;

namespace cbdmResultsViewer.Report
{
    public class ParameterStorage
    {

        /// <summary>
        /// Returns the internal list itself, so changes a caller makes to it change the stored
        /// parameters.
        /// </summary>
        public List<ReportParameter> Parameters
        {
            get
            {
                return theParameters;
            }
        }

        public void clearParameters()
        {
            theParameters.Clear();
        }

        /// <summary>
        /// Names are not checked, so adding the same name twice leaves two entries.
        /// </summary>
        public void addParameters(string paramName, string value)
        {
            ReportParameter parameter = new ReportParameter(paramName, value);
            theParameters.Add(parameter);
        }
        /// <summary>
        /// ToString uses the current culture, so 85.4 may come out as "85,4" on some systems.
        /// </summary>
        public void addParameters(string paramName, double value)
        {
            ReportParameter parameter = new ReportParameter(paramName, value.ToString());
            theParameters.Add(parameter);
        }
        /// <summary>
        /// Produces "True" or "False".
        /// </summary>
        public void addParameters(string paramName, bool value)
        {
            ReportParameter parameter = new ReportParameter(paramName, value.ToString());
            theParameters.Add(parameter);
        }

        private List<ReportParameter> theParameters = new List<ReportParameter>();
    }
}
