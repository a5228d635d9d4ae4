/*
 * Fills the zone summary report. LoadReport picks the embedded report layout, stores the zone and
 * the overshadowing settings in fields, sets header parameters from whichever result sets the
 * shared document holds, and hooks subreport processing. Each subreport then asks the handler for
 * data by its path. The handler builds that calculation's data source from the same stored zone
 * and settings, so LoadReport must run before the viewer renders.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Microsoft.Reporting.WinForms;
using DaylightAnalysisResults.data;
using System.CodeDom.Compiler;
using EDSL.Controls;
using DaylightAnalysisResults.HelperClasses;

namespace DaylightAnalysisResults.ReportCode.ReportSettings
{
    class rptZoneReport : rptBase<rptZoneReport>
    {
        /// <summary>
        /// Set by LoadReport and read by every subreport case. Its name is the key into the
        /// name-keyed result sets, while the instance itself is the key for the APSH and VSC
        /// lookups.
        /// </summary>
        ZoneData associatedZoneData;
        /// <summary>
        /// Left null when the document has no overshadowing results; the subreport handler reads it
        /// to size the overshadowing preview.
        /// </summary>
        POSettings poSettings;

        public override void LoadReport(ref ReportViewer reportViewer, LoadReportArgs reportArgs)
        {
            reportViewer.LocalReport.ReportEmbeddedResource = "DaylightAnalysisResults.RDLCs.ZoneReport.rdlc";

            associatedZoneData = reportArgs.associatedZoneData;

            // Subreports get their data only through this event, so without it every subreport
            // would render with no data source.
            reportViewer.LocalReport.SubreportProcessing += LocalReport_SubreportProcessing;

            ParameterStorage paramStorage = new ParameterStorage();
            paramStorage.addParameters("ZoneName", string.Format("Daylight Results Summary: {0}", associatedZoneData.Name));

            // Reset on each load so settings from an earlier report are not reused when the
            // current document has no overshadowing set.
            poSettings = null;
            if (DAResultDocument.data.getResultSet(CalculationType.PermenantOvershadowing) != null)
            {
                // The cast cannot fail: setResultsSet stores each set with as, so this slot holds
                // either this type or null.
                var poSet = (resPOSet)DAResultDocument.data.getResultSet(CalculationType.PermenantOvershadowing);
                poSettings = poSet.Settings;
            }
            if (poSettings != null)
            {
                // Only the time of day is used; ToShortTimeString formats it in the current
                // culture, e.g. hour 6 and minute 0 give 06:00 or 6:00 AM. Hours outside 0 to 23
                // or minutes outside 0 to 59 throw ArgumentOutOfRangeException.
                DateTime date = new DateTime(2017, 3, 21, poSettings.Start_Hour, poSettings.Start_Minute, 0);
                paramStorage.addParameters("PO_StartTime", date.ToShortTimeString());
                date = new DateTime(2017, 3, 21, poSettings.End_Hour, poSettings.End_Minute, 0);
                paramStorage.addParameters("PO_EndTime", date.ToShortTimeString());
                // E.g. the default interval of 10 is shown as "10 minutes".
                paramStorage.addParameters("PO_Interval", string.Format("{0} minutes", poSettings.Interval_Minutes));
            }

            // The APSH parameters are set only when APSH results exist, just as the overshadowing
            // ones above are.
            if (DAResultDocument.data.getResultSet(CalculationType.APSH) != null)
            {
                var apshSet = (resAPSHSet)DAResultDocument.data.getResultSet(CalculationType.APSH);
                paramStorage.addParameters("APSH_WeatherName", apshSet.Weather.Name);
                paramStorage.addParameters("APSH_TotalProbSunnyHours", (double)apshSet.TotalAnnualSunnyHours);
            }


            reportViewer.LocalReport.SetParameters(paramStorage.Parameters);

        }
        /// <summary>
        /// Runs for each subreport. e.ReportPath names the subreport and selects the calculation,
        /// and the data source name in each case must match the dataset name the layout expects.
        /// </summary>
        void LocalReport_SubreportProcessing(object sender, SubreportProcessingEventArgs e)
        {
            ReportDataSource reportDataSource = null;

            string reportSub = e.ReportPath;


            switch (reportSub)
            {
                case "DaylightFactor":
                    // Each source starts with an empty list, which is what the subreport gets when
                    // the result set is missing or has no entry for this zone.
                    reportDataSource = new ReportDataSource("DaylightAnalysisResults_data_resDaylightFactor", new List<resDaylightFactor>());

                    var dfSet = (resDaylightFactorSet)DAResultDocument.data.getResultSet(CalculationType.DaylightFactor);
                    // Daylight factor, distribution, overshadowing and EFZ results are keyed by
                    // zone name.
                    if (dfSet != null && dfSet.Results.ContainsKey(associatedZoneData.Name))
                        rptDaylightFactor.Instance.CreateZoneReportObject(false, false, dfSet.Results[associatedZoneData.Name], reportDataSource);

                    break;
                case "DaylightDistribution":
                    reportDataSource = new ReportDataSource("DaylightAnalysisResults_data_resDaylightDistribution", new List<resDaylightDistribution>());
                    var dddSet = (resDaylightDistributionSet)DAResultDocument.data.getResultSet(CalculationType.DaylightDistribution);
                    if (dddSet != null && dddSet.Results.ContainsKey(associatedZoneData.Name))
                        rptDaylightDistribution.Instance.CreateZoneReportObject(false, false, dddSet.Results[associatedZoneData.Name], reportDataSource);

                    break;
                case "PermenantOvershadowing":
                    reportDataSource = new ReportDataSource("DaylightAnalysisResults_data_resPO", new List<resPO>());

                    // Runs before the null check on the result set, so it is 0 when LoadReport
                    // found no settings. An interval of 0 divides by zero. E.g. 120 / 10 gives 12
                    // steps, and an interval over 120 gives 0.
                    int POVisualisationLength = poSettings != null ? 120 / poSettings.Interval_Minutes : 0;//120 minutes is the length of the preview.
                    var POSet = (resPOSet)DAResultDocument.data.getResultSet(CalculationType.PermenantOvershadowing);
                    if (POSet != null && POSet.Results.ContainsKey(associatedZoneData.Name))
                        rptPermenantOvershadowing.Instance.CreateZoneReportObject(false, false, POSet.Results[associatedZoneData.Name], reportDataSource, POVisualisationLength);
                    break;
                case "EFZ":
                    reportDataSource = new ReportDataSource("DaylightAnalysisResults_data_resEFZ", new List<resEFZ>());
                    var EFZSet = (resEFZset)DAResultDocument.data.getResultSet(CalculationType.EFZ);
                    if (EFZSet != null && EFZSet.Results.ContainsKey(associatedZoneData.Name))
                        rptEFZ.Instance.CreateZoneReportObject(false, false, EFZSet.Results[associatedZoneData.Name], reportDataSource);

                    break;
                case "APSH":
                    reportDataSource = new ReportDataSource("DaylightAnalysisResults_data_winResAPSH", new List<winResAPSH>());
                    var apshSet = (resAPSHSet)DAResultDocument.data.getResultSet(CalculationType.APSH);

                    if (apshSet == null)
                        break;

                    // APSH and VSC results are regrouped into a dictionary keyed by ZoneData, so
                    // the lookup below depends on how ZoneData instances compare as keys.
                    var apshWindowResultsByZone = rptAPSH.Instance.sortResultsByZone(apshSet.Results);

                    if (!apshWindowResultsByZone.ContainsKey(associatedZoneData))//there aren't any results for this zone, back out.
                        break;

                    // Pairs the zone with its own window results for the report builder.
                    var linkedUpZoneData = new KeyValuePair<ZoneData, List<winResAPSH>>(associatedZoneData, apshWindowResultsByZone[associatedZoneData]);

                    rptAPSH.Instance.CreateZoneReportObject(false, false, reportDataSource, linkedUpZoneData, true);

                    break;
                case "VSC":
                    reportDataSource = new ReportDataSource("DaylightAnalysisResults_data_resVSC", new List<resVSC>());

                    var VSCSet = (resVSCSet)DAResultDocument.data.getResultSet(CalculationType.VSC);
                    if (VSCSet != null)
                    {
                        var vscWindowResultsByZone = rptVSC.Instance.sortResultsByZone(VSCSet.Results);

                        if (vscWindowResultsByZone.ContainsKey(associatedZoneData))
                        {
                            var kvpair = new KeyValuePair<ZoneData, List<resVSC>>(associatedZoneData, vscWindowResultsByZone[associatedZoneData]);
                            rptVSC.Instance.CreateZoneReportObject(false, false, reportDataSource, kvpair);
                        }
                    }
                    break;
            }

            // Each listed path assigns reportDataSource before this, so those subreports always
            // receive a source, either empty or passed to a report builder.
            e.DataSources.Add(reportDataSource);
        }
    }
}
