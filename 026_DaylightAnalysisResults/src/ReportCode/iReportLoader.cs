/*
 * Contract for a report loader that fills a ReportViewer from LoadReportArgs, raises
 * ProgressUpdate while loading, exposes an error string afterwards, and swaps settings objects.
 */
using DaylightAnalysisResults.HelperClasses;
using Microsoft.Reporting.WinForms;
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;

namespace DaylightAnalysisResults.ReportCode
{
    public interface iReportLoader
    {
        event EventHandler ProgressUpdate;

        void LoadReport(ref ReportViewer reportViewer, LoadReportArgs reportArgs);

        string getReportError();

        void setReportSettings(object o);

        object getReportSettings();

        List<SummaryProperty> getSummaryProps();
    }
}
