/*
 * Builds the permanent overshadowing report by pointing the viewer at its embedded RDLC and
 * filling a single data source with every result in the document's result set. While filling it,
 * the code can draw existing and proposed grid images for each result through one shared static
 * ZonePlan. Settings come from getReportSettings, or from a new default object when none is
 * stored. Progress is raised about once per hundredth of the results. When there is no result set,
 * an error is set and the method returns before any report parameters are set.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Reporting.WinForms;
using EDSL.Controls.TasDrawZones;
using DaylightAnalysisResults.data;
using DaylightAnalysisResults.Extensions;
using DaylightAnalysisResults.ReportCode.ReportSettings;
using ZoneData = DaylightAnalysisResults.data.ZoneData;

namespace DaylightAnalysisResults.ReportCode
{
    public class rptPermenantOvershadowing : rptBase<rptPermenantOvershadowing>
    {
        /// <summary>
        /// A single plan object is shared by every call and every result, so each result clears and
        /// reloads it before drawing.
        /// </summary>
        private static ZonePlan zonePlan = new ZonePlan();




        public override void LoadReport(ref ReportViewer reportViewer, LoadReportArgs reportArgs)
        {

            //Load the RDLC
            reportViewer.LocalReport.ReportEmbeddedResource = "DaylightAnalysisResults.RDLCs." + data.CalculationType.PermenantOvershadowing.ToString() + ".rdlc";

            //Report Settings
            rptSettings_PO report = (rptSettings_PO)getReportSettings();
            // A new default is also registered with the document by the base constructor.
            if (report == null)
                report = new rptSettings_PO();
            
            //Add Datasource
            ReportDataSource RD = new ReportDataSource("DaylightAnalysisResults_data_resPO", new List<resPO>());
            reportViewer.LocalReport.DataSources.Add(RD);

            //Setup Parameter Storage
            POSettings poSettings = null;

            if (DAResultDocument.data.getResultSet(data.CalculationType.PermenantOvershadowing) != null)
            {
                resPOSet resSet = (resPOSet)DAResultDocument.data.getResultSet(data.CalculationType.PermenantOvershadowing);

                //Get Settings
                poSettings = resSet.Settings;

                // Gives the number of calculation steps in two hours, using integer division. For
                // example, a 10-minute interval gives 12 and a 50-minute interval gives 2. An
                // interval of 0 throws DivideByZeroException.
                int twoHours = 120 / poSettings.Interval_Minutes;

                //Create Windows over Resulting Set
                int i = 0;
                int total = resSet.Results.Count;
                // total / 100 is integer division, floored at 1. With 250 results the value is 2,
                // so progress fires on every second result. With 50 results it fires on every
                // result.
                double update = Math.Max(1, total / 100);

                foreach (resPO res in resSet.Results.Values)
                {
                    CreateZoneReportObject(reportArgs.CancellationPending, report.HideImages, res, RD, twoHours);
                    i++;
                    if (i % update == 0)
                    {
                        // For example, i = 125 of 250 results gives v = 50.
                        int v = (int)Math.Round((double)i / (double)total * 100, 0);
                        RaiseProgressChangedEvent(v, "");
                    }
                }

            }
            else
            {
                // Returning here skips SetParameters, so the viewer gets only the RDLC and the
                // empty data source.
                setReportError("There are no Permanent Overshadowing results in this file.");
                return;
            }

            ParameterStorage ps = new ParameterStorage();
            ps.addParameters("HideImages", report.HideImages);
            ps.addParameters("HideZoneByZoneBreakdown", report.HideZoneByZoneBreakdown);
            ps.addParameters("HideSummaryTable", report.HideResultsSummary);
            // The room-reference section is always shown in this report.
            ps.addParameters("HideRoomReference", false);
            if (poSettings != null)
            {
                // The fixed day is used only to carry the settings' hour and minute, so that
                // ToShortTimeString formats them in the current culture.
                DateTime today = new DateTime(2017, 3, 21, poSettings.Start_Hour, poSettings.Start_Minute, 0);
                ps.addParameters("StartTime", today.ToShortTimeString());
                today = new DateTime(2017, 3, 21, poSettings.End_Hour, poSettings.End_Minute, 0);
                ps.addParameters("EndTime", today.ToShortTimeString());
                ps.addParameters("Interval", string.Format("{0} minutes", poSettings.Interval_Minutes));
            }
            reportViewer.LocalReport.SetParameters(ps.Parameters);
        }



        /// <summary>
        /// Adds one result row to rds, first drawing its images unless they are hidden. If
        /// cancellation is pending it returns before anything is drawn or added.
        /// </summary>
        public void CreateZoneReportObject(bool CancellationPending, bool HideImages, resPO res, ReportDataSource rds, int twoHours)
        {
            if (CancellationPending)
                return;



            // TwoHours is set on the result even when images are hidden.
            res.TwoHours = twoHours;



            if (!HideImages)
            {
                // ClearAll runs first so that walls and windows from the previously drawn zone do
                // not show in this one.
                ZoneData z = res.ZoneData;

                //LOAD ZONE DATA
                zonePlan.Zone_data.ClearAll();
                zonePlan.Zone_data.LoadWalls(z.Walls);
                zonePlan.Zone_data.LoadWindows(z.WindowLines);

                //Create colour map
                int[,] CM = new int[,] { { 255, 255, 0, 0 }, { 255, 0, 255, 0 } };

                //REPORT SETTINGS
                zonePlan.DisplaySettings.ColourBar.SetCustomColourMap(CM);
                zonePlan.DisplaySettings.Edgeoffset = 0;
                // The static colour range runs from 0 to just under four hours' worth of steps.
                // For example, twoHours = 12 gives 0 to 23.99.
                zonePlan.DisplaySettings.ColourBar.SetModeStatic(0, (float)(twoHours * 2 - 0.01));

                //EXISTING RESULTS
                res.SetJpegCompression(85);
                // The user2 slot is overwritten for the existing grid and then for the proposed
                // grid. DisplayResults must follow each assignment before drawing, or the image
                // shows the previous grid.
                zonePlan.Zone_data.LightResults[ZoneResultDisplays.user2] = res.ExistingLuxGrid.toLightResult();
                zonePlan.DisplayResults(ZoneResultDisplays.user2);
                // Images are 359 by 359 pixels, the same size as in rptVSC.
                res.setCurrentReportImageExisting(zonePlan.DrawToImageFile(359, 359));

                //PROPOSED RESULTS
                zonePlan.Zone_data.LightResults[ZoneResultDisplays.user2] = res.ProposedLuxGrid.toLightResult();
                zonePlan.DisplayResults(ZoneResultDisplays.user2);
                res.setCurrentReportImageProposed(zonePlan.DrawToImageFile(359, 359));

            }

            
            ((System.Collections.IList)rds.Value).Add(res);
        }
    }
}
