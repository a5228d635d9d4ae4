/*
 * Builds the APSH report, in which results belong to windows rather than to zones. LoadReport
 * groups the window results by zone. For each zone, CreateZoneReportObject draws the zone plan
 * twice with window labels, once showing the existing window references and once showing the
 * proposed ones. It stores both images on the zone's first window result and adds all of the
 * zone's window results to the data source. Each label is pushed off its window's midpoint along
 * the window's normal, and PointPosition equality detects labels that land on the same spot. The
 * report flags, the weather name and the total sunny hours are passed in as parameters.
 */
using DaylightAnalysisResults.data;
using DaylightAnalysisResults.Extensions;
using DaylightAnalysisResults.ReportCode.ReportSettings;
using EDSL.Controls.TasDrawZones;
using Microsoft.Reporting.WinForms;
using System;
using System.Collections.Generic;
using ZoneData = DaylightAnalysisResults.data.ZoneData;

namespace DaylightAnalysisResults.ReportCode
{
    public class rptAPSH : rptBase<rptAPSH>
    {
        private static ZonePlan zonePlan = new ZonePlan();

        #region Overriding Methods
        public override void LoadReport(ref ReportViewer reportViewer, LoadReportArgs reportArgs)
        {
            reportViewer.LocalReport.ReportEmbeddedResource = "DaylightAnalysisResults.RDLCs." + CalculationType.APSH.ToString() + ".rdlc";

            rptSettings_APSH apshSettings = (rptSettings_APSH)this.getReportSettings();
            if (apshSettings == null)
                apshSettings = new rptSettings_APSH();

            ReportDataSource rds = new ReportDataSource("DaylightAnalysisResults_data_winResAPSH", new List<winResAPSH>());
            reportViewer.LocalReport.DataSources.Add(rds);

            // Stops when the set is missing or holds no window results. This check also guarantees
            // that the grouping below contains at least one zone.
            if (DAResultDocument.data.getResultSet(CalculationType.APSH) == null || !(((resAPSHSet)DAResultDocument.data.getResultSet(CalculationType.APSH)).Results.Count > 0))
            {
                setReportError("There are no APSH results in this file.");
                return;
            }

            Dictionary<ZoneData, List<winResAPSH>> sortedResults = sortResultsByZone(((resAPSHSet)DAResultDocument.data.getResultSet(CalculationType.APSH)).Results);
            int index = 0;
            // Progress counts zones, not windows, because each loop step handles one zone.
            int total = sortedResults.Count;
            double step = total / 100;

            foreach (KeyValuePair<ZoneData, List<winResAPSH>> zdRes in sortedResults)
            {
                CreateZoneReportObject(reportArgs.CancellationPending, apshSettings.HideImages, rds, zdRes, apshSettings.HideZoneSummary);
                index++;
                if (index % step == 0)
                {
                    int percentComplete = (int)Math.Round(((double)index / total) * 100, 0);
                    RaiseProgressChangedEvent(percentComplete, "");
                }
            }

            ParameterStorage ps = new ParameterStorage();
            resAPSHSet res = DAResultDocument.data.getResultSet(CalculationType.APSH) as resAPSHSet;
            if (res == null)
            {
                setReportError("There are no APSH results in this file.");
                return;
            }
            ps.addParameters("HideRowSummary", apshSettings.HideZoneSummary);
            ps.addParameters("HideZoneByZoneBreakdown", apshSettings.HideZoneByZoneBreakdown);
            ps.addParameters("HideSummaryTable", apshSettings.HideResultsSummary);
            ps.addParameters("HideImages", apshSettings.HideImages);
            ps.addParameters("WeatherName", res.Weather.Name);
            // The cast selects the double overload, so the total is sent as text formatted for the
            // current culture.
            ps.addParameters("TotalProbSunnyHours", (double)res.TotalAnnualSunnyHours);
            ps.addParameters("HideRoomReference", false);
            reportViewer.LocalReport.SetParameters(ps.Parameters);
        }
        #endregion

        #region "helper methods"
        /// <summary>
        /// Groups window results by ZoneData, in the order in which each zone first appears. A
        /// zone's list is created only when its first window is added, so no list is ever empty.
        /// </summary>
        public Dictionary<ZoneData, List<winResAPSH>> sortResultsByZone(IList<winResAPSH> Results)
        {
            Dictionary<ZoneData, List<winResAPSH>> sortedResults = new Dictionary<ZoneData, List<winResAPSH>>();
            foreach (winResAPSH wrAPSH in Results)
            {
                if (!sortedResults.ContainsKey(wrAPSH.ZoneData))
                    sortedResults.Add(wrAPSH.ZoneData, new List<winResAPSH>());
                sortedResults[wrAPSH.ZoneData].Add(wrAPSH);
            }
            return sortedResults;
        }

        /// <summary>
        /// Moves a label that lands exactly on an already placed label by 0.7 along the same normal
        /// used for the first offset. The label is moved only once, and its new position is not
        /// checked again.
        /// </summary>
        public void labelPositionCheck(ref PointPosition point, List<PointPosition> currentPointsList, wrWindow w, float xHat, float yHat, float norm)
        {
            if (currentPointsList.Contains(point))
            {
                point.x += (float)(0.7 * yHat / norm);
                point.y += (float)(0.7 * -xHat / norm);
            }
        }

        #endregion

        public void CreateZoneReportObject(bool CancellationPending, bool HideImages, ReportDataSource rds, KeyValuePair<ZoneData, List<winResAPSH>> zdRes, bool HideZoneSummary)
        {

            #region image stuff
            if (CancellationPending)
                return;

            zonePlan.Zone_data.ClearAll();
            zonePlan.Zone_data.LoadWalls(zdRes.Key.Walls);
            zonePlan.Zone_data.LoadWindows(zdRes.Key.WindowLines);
            zonePlan.DisplaySettings.ColourBar.SetColourMap(ColourMaps.BlueRed);

            zonePlan.DisplaySettings.Edgeoffset = 0;
            zonePlan.DisplaySettings.ColourBar.IsVisible = false;

            // A zone-level result named after the zone. Every window result in the group is linked
            // to it and registered with it.
            zoneResAPSH zonePlanRes = new zoneResAPSH(zdRes.Key.Name);

            List<PointLabel> PointLabels = new List<PointLabel>();
            List<PointLabel> PointLabels2 = new List<PointLabel>();

            List<PointPosition> currentPointList = new List<PointPosition>();

            foreach (winResAPSH wrAPSH in zdRes.Value)
            {
                wrAPSH.parentObject = zonePlanRes;
                wrAPSH.parentObject.addWindow(wrAPSH);
                wrWindow w = DAResultDocument.data.getWindow(wrAPSH.WindowReferenceExisting);
                // The label starts at the midpoint of the window line. (xHat, yHat) is the line's
                // direction, and (yHat, -xHat)/norm is the unit vector perpendicular to it.
                PointPosition labelPoint = new PointPosition((w.Location.x0 + w.Location.x1) / 2, (w.Location.y0 + w.Location.y1) / 2);
                float xHat = w.Location.x1 - w.Location.x0;
                float yHat = w.Location.y1 - w.Location.y0;
                double norm = Math.Sqrt(Math.Pow(xHat, 2) + Math.Pow(yHat, 2));

                // A zero-length window has no direction, so its label stays at the midpoint and no
                // division by zero occurs.
                if (norm != 0)
                {
                    // The offset is 1 for a line running towards negative y, 0.7 for a line
                    // running towards negative x, and 0.3 otherwise. For example, for a window
                    // from (0,2) to (0,0), the midpoint (0,1) moves by (-1,0) to (-1,1).
                    if (yHat < 0 && xHat == 0)
                    {
                        labelPoint.x += (float)(yHat / norm);
                        labelPoint.y += (float)(-xHat / norm);
                    }
                    else if (xHat < 0 && yHat == 0)
                    {
                        labelPoint.x += (float)(0.7 * yHat / norm);
                        labelPoint.y += (float)(0.7 * -xHat / norm);
                    }
                    else
                    {
                        labelPoint.x += (float)(0.3 * yHat / norm);
                        labelPoint.y += (float)(0.3 * -xHat / norm);
                    }
                }
                labelPositionCheck(ref labelPoint, currentPointList, w, xHat, yHat, (float)norm);
                PointLabels.Add(new PointLabel(labelPoint.x, labelPoint.y, w.WindowReferenceExisting));
                // Both label lists use the same positions, so the two images differ only in the
                // reference text they show.
                PointLabels2.Add(new PointLabel(labelPoint.x, labelPoint.y, w.WindowReferenceProposed));
                currentPointList.Add(labelPoint);
            }
            // Indexing [0] cannot fail because each zone's list holds at least one window. The
            // zone's two images are stored only on this first window result.
            winResAPSH tmpWRAH = zdRes.Value[0];
            zonePlan.Zone_data.Labels = PointLabels;
            tmpWRAH.setCurrentReportImageExisting(zonePlan.DrawToImageFile(359, 359));
            zonePlan.Zone_data.Labels = PointLabels2;
            tmpWRAH.setCurrentReportImageProposed(zonePlan.DrawToImageFile(359, 359));
            tmpWRAH.SetJpegCompression(85);
            #endregion

            // Every window is added to the data source, although only the first one carries the
            // images.
            foreach (winResAPSH wrAPSH in zdRes.Value)
            {
                ((List<winResAPSH>)rds.Value).Add(wrAPSH);
            }
        }


    }

    public class PointPosition : IEquatable<PointPosition>
    {
        public float x;
        public float y;

        /// <summary>
        /// Compares x and y exactly, so points that differ only by rounding noise count as
        /// different. List.Contains in labelPositionCheck relies on this comparison.
        /// </summary>
        public bool Equals(PointPosition point)
        {
            if (point == null)
                return false;

            if (this.x != point.x)
                return false;

            if (this.y != point.y)
                return false;

            return true;
        }

        public override bool Equals(object obj)
        {
            return this.Equals(obj as PointPosition);
        }

        public override int GetHashCode()
        {
            // Truncates the product to an int, so equal points always get equal hashes. (1.5, 2)
            // and (3, 1) both hash from 3, but Equals still tells them apart by comparing both
            // coordinates.
            return ((int)(this.x * this.y)).GetHashCode();
        }

        public PointPosition(float xPos, float yPos)
        {
            this.x = xPos;
            this.y = yPos;
        }
    }
}
