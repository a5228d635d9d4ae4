/*
 * Serves as the shared base for report loaders. Each concrete type T gets one static instance,
 * which keeps a settings object and the last error and raises progress events while its LoadReport
 * fills a ReportViewer. The stored error is cleared whenever the document data changes.
 */
using DaylightAnalysisResults.data;
using DaylightAnalysisResults.HelperClasses;
using Microsoft.Reporting.WinForms;
using System;
using System.Collections.Generic;

namespace DaylightAnalysisResults.ReportCode
{
    public abstract class rptBase<T> : iReportLoader where T : rptBase<T>, new()
    {
        /// <summary>
        /// Created once for each T when that type is first used. Because the base constructor
        /// subscribes to DataChanged, this instance stays subscribed to it.
        /// </summary>
        private static T _instance = new T();
        private object reportSettings;
        private string errorMsg = null;

        public static T Instance
        {
            get
            {
                return _instance;
            }
        }

        public event EventHandler ProgressUpdate;
        public delegate void ProgressChangedEventHandler(int value, string msg);

        public rptBase()
        {
            DAResultDocument.data.DataChanged += new DAResultDocument.DataChangedEventHandler(DataChangedEventHandler);
        }

        public void RaiseProgressChangedEvent(int value, string message)
        {
            ProgressChangedEventArgs e = new ProgressChangedEventArgs(value, message);
            if (ProgressUpdate != null) ProgressUpdate(this, e);
        }

        public string getReportError() { return errorMsg; }
        public void setReportError(string msg) { errorMsg = msg; }
        public virtual List<SummaryProperty> getSummaryProps() { return new List<SummaryProperty>(); }
        /// <summary>
        /// The settings are stored untyped, and each subclass casts them to its own settings class
        /// in LoadReport, so passing an object of another type makes that cast throw.
        /// </summary>
        public virtual object getReportSettings() { return reportSettings; }
        public virtual void setReportSettings(object o) { reportSettings = o; }
        public abstract void LoadReport(ref ReportViewer reportViewer, LoadReportArgs reportArgs);

        private void DataChangedEventHandler()
        {
            errorMsg = null;
        }
    }
}
