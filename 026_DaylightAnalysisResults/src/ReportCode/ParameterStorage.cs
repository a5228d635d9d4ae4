/*
 * Collects named report parameters as string values in one list, so a report loader can add them
 * one at a time and then pass the whole list to LocalReport.SetParameters in a single call.
 */
using Microsoft.Reporting.WinForms;
using System.Collections.Generic;

namespace DaylightAnalysisResults.ReportCode
{
    public class ParameterStorage
    {
        private List<ReportParameter> theParameters = new List<ReportParameter>();

        /// <summary>
        /// Returns the live list itself, so any change the caller makes to it also shows up here.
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

        public void addParameters(string paramName, string value)
        {
            ReportParameter param = new ReportParameter(paramName, value);
            theParameters.Add(param);
        }

        /// <summary>
        /// value.ToString() follows the current culture, so 1234.5 may be stored as "1234.5" or as
        /// "1234,5".
        /// </summary>
        public void addParameters(string paramName, double value)
        {
            ReportParameter param = new ReportParameter(paramName, value.ToString());
            theParameters.Add(param);
        }

        public void addParameters(string paramName, bool value)
        {
            ReportParameter param = new ReportParameter(paramName, value.ToString());
            theParameters.Add(param);
        }

        public ParameterStorage()
        {

        }
    }
}
