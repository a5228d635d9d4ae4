/*
 * Builds the VSC report. Results are grouped by zone, and for each zone one plan is drawn with
 * window-reference labels for the existing scheme and one for the proposed scheme. Both images are
 * stored on the zone's first result, and every result is added as a row. A single static ZonePlan
 * is reused across zones, and label placement uses rptAPSH.Instance.labelPositionCheck. When the
 * result set is missing or empty, the method sets an error and returns before any report
 * parameters are set.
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
    public class rptVSC : rptBase<rptVSC>
    {
        private static ZonePlan zonePlan = new ZonePlan();



        public override void LoadReport(ref ReportViewer reportViewer, LoadReportArgs reportArgs)
        {
            //Load RDLC
            reportViewer.LocalReport.ReportEmbeddedResource = "DaylightAnalysisResults.RDLCs." + data.CalculationType.VSC.ToString() + ".rdlc";

            //Report Settings
            rptSettings_VSC report = (rptSettings_VSC)getReportSettings();
            if (report == null)
                report = new rptSettings_VSC();
            
            //Add Datasource
            ReportDataSource RD = new ReportDataSource("DaylightAnalysisResults_data_resVSC", new List<resVSC>());
            reportViewer.LocalReport.DataSources.Add(RD);

            // An existing but empty result set is treated the same as a missing one.
            if (DAResultDocument.data.getResultSet(data.CalculationType.VSC) != null && ((resVSCSet)DAResultDocument.data.getResultSet(data.CalculationType.VSC)).Results.Count != 0)
            {

                //Group results by zone
                Dictionary<ZoneData, List<resVSC>> sortResults = sortResultsByZone(((resVSCSet)DAResultDocument.data.getResultSet(data.CalculationType.VSC)).Results);

                //Create windows over sorted results
                int i = 0;
                // Progress is counted per zone, not per result, so total is the number of distinct
                // zones.
                int total = sortResults.Count;
                double update = Math.Max(1, total / 100);
                foreach (KeyValuePair<ZoneData, List<resVSC>> zdRes in sortResults)
                {
                    // The cancellation flag is read once per zone. When it is set,
                    // CreateZoneReportObject returns and that zone adds no rows.
                    CreateZoneReportObject(reportArgs.CancellationPending, report.HideImages, RD, zdRes);
                    i++;

                    if (i % update == 0)
                    {
                        int v = (int)Math.Round((double)i / (double)total * 100, 0);
                        RaiseProgressChangedEvent(v, "");
                    }
                }
            }
            else
            {
                setReportError("There are no VSC results in the file.");
                return;
            }

            ParameterStorage ps = new ParameterStorage();
            ps.addParameters("HideImages", report.HideImages);
            ps.addParameters("HideZoneByZoneBreakdown", report.HideZoneByZoneBreakdown);
            ps.addParameters("HideSummaryTable", report.HideResultsSummary);
            ps.addParameters("HideRoomReference", false);
            reportViewer.LocalReport.SetParameters(ps.Parameters);
        }





        /// <summary>
        /// Groups results into lists keyed by ZoneData, using the dictionary's key equality. Within
        /// each list, results keep their input order. Every list created here holds at least one
        /// result.
        /// </summary>
        public Dictionary<ZoneData, List<resVSC>> sortResultsByZone(IList<resVSC> Results)
        {
            Dictionary<ZoneData, List<resVSC>> dR = new Dictionary<ZoneData, List<resVSC>>();

            foreach (resVSC res in Results)
            {
                if (!dR.ContainsKey(res.ZoneData))
                    dR.Add(res.ZoneData, new List<resVSC>());
                dR[res.ZoneData].Add(res);
            }

            return dR;
        }

        /// <summary>
        /// Draws one zone, puts labels at each result's existing window, and appends all of the
        /// zone's results to rds. The colour bar is hidden, and no light results are loaded.
        /// </summary>
        public void CreateZoneReportObject(bool CancellationPending, bool HideImages, ReportDataSource rds, KeyValuePair<ZoneData, List<resVSC>> zdRes)
        {
            if (CancellationPending)
                return;

            ZoneData z = zdRes.Key;

            //LOAD ZONE DATA
            zonePlan.Zone_data.ClearAll();
            zonePlan.Zone_data.LoadWalls(z.Walls);
            zonePlan.Zone_data.LoadWindows(z.WindowLines);

            //REPORT SETTINGS
            zonePlan.DisplaySettings.ColourBar.SetColourMap(ColourMaps.BlackYellowRed);
            zonePlan.DisplaySettings.Edgeoffset = 0;
            zonePlan.DisplaySettings.ColourBar.IsVisible = false;

            //CREATE LABELS
            List<PointLabel> labels = new List<PointLabel>();
            List<PointLabel> labelsP = new List<PointLabel>();

            //HEADERS
            List<PointPosition> headerPos = new List<PointPosition>();

            foreach (resVSC res in zdRes.Value)
            {
                wrWindow w = DAResultDocument.data.getWindow(res.ExistingWindowReference);

                // The label starts at the midpoint of the window's plan line.
                PointPosition pp = new PointPosition((w.Location.x0 + w.Location.x1) / 2, (w.Location.y0 + w.Location.y1) / 2);

                float xp = w.Location.x1 - w.Location.x0;
                float yp = w.Location.y1 - w.Location.y0;
                // dist is the window line's length. (yp, -xp) / dist is a unit vector
                // perpendicular to the line, and the label is pushed along it.
                double dist = Math.Sqrt(Math.Pow(xp, 2) + Math.Pow(yp, 2));
                // For a zero-length window, the label stays at the midpoint.
                if (dist != 0)
                {

                    // The push is 1 unit for a line running toward negative y, 0.7 for one running
                    // toward negative x, and 0.3 otherwise. For example, a line from (0,2) to
                    // (0,0) gives xp = 0, yp = -2 and dist = 2. Its midpoint (0,1) moves by (-1,0)
                    // to (-1,1).
                    if (yp < 0 && xp == 0)
                    {
                        pp.x = pp.x + (float)(yp / dist);
                        pp.y = pp.y + (float)(-xp / dist);
                    }
                    else if (xp < 0 && yp == 0)
                    {
                        pp.x = pp.x + (float)(0.7 * yp / dist);
                        pp.y = pp.y + (float)(0.7 * -xp / dist);
                    }
                    else
                    {
                        pp.x = pp.x + (float)(0.3 * yp / dist);
                        pp.y = pp.y + (float)(0.3 * -xp / dist);
                    }
                }

                //Compare it to rest of positions
                rptAPSH.Instance.labelPositionCheck(ref pp, headerPos, w, (float)xp, (float)yp, (float)dist);

                // pp was passed by ref to labelPositionCheck along with the positions already
                // placed, so whatever it leaves in pp is used for both labels and recorded for the
                // windows that follow.
                labels.Add(new PointLabel(pp.x, pp.y, w.WindowReferenceExisting));
                labelsP.Add(new PointLabel(pp.x, pp.y, w.WindowReferenceProposed));
                headerPos.Add(pp);
            }

            //UPDATE EXISTING
            resVSC currentRes = zdRes.Value[0];
            // Only the zone's first result gets the images. Indexing [0] is valid because every
            // group holds at least one result.
            zonePlan.Zone_data.Labels = labels;
            currentRes.setCurrentReportImageExisting(zonePlan.DrawToImageFile(359, 359));

            //UPDATE PROPOSED
            zonePlan.Zone_data.Labels = labelsP;
            // Existing and proposed labels share the same positions and differ only in which
            // window reference they show.
            currentRes.setCurrentReportImageProposed(zonePlan.DrawToImageFile(359, 359));


            currentRes.SetJpegCompression(85);
            // Every result in the zone becomes a row, including those that carry no images.
            foreach (resVSC res in zdRes.Value)
                ((System.Collections.IList)rds.Value).Add(res);
        }
    }
}
