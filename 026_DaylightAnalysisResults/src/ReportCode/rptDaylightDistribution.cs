/*
 * Fills a ReportViewer with the Daylight Distribution report. LoadReport picks the embedded RDLC,
 * binds an empty list as the data source, and then passes each result in the document's Daylight
 * Distribution set to CreateZoneReportObject. That method may draw a plan image onto the result
 * before appending the result to the list. Progress is raised as results are processed, and the
 * report's visibility flags come from the saved settings or from defaults. When the document has
 * no such results, only an error message is recorded.
 */
using DaylightAnalysisResults.data;
using DaylightAnalysisResults.Extensions;
using DaylightAnalysisResults.ReportCode.ReportSettings;
using EDSL.Controls.TasDrawZones;
using Microsoft.Reporting.WinForms;
using System.Collections.Generic;
using System.Drawing;
using ZoneData = DaylightAnalysisResults.data.ZoneData;

namespace DaylightAnalysisResults.ReportCode
{
    public class rptDaylightDistribution : rptBase<rptDaylightDistribution>
    {
        /// <summary>
        /// One renderer is shared by every call, so each zone resets it with ClearAll before
        /// loading its own walls and windows.
        /// </summary>
        private static ZonePlan zonePlan = new ZonePlan();

        #region Overriding Methods
        public override void LoadReport(ref ReportViewer reportViewer, LoadReportArgs reportArgs)
        {
            // This resolves to "DaylightAnalysisResults.RDLCs.DaylightDistribution.rdlc", so the
            // embedded resource name must match the enum member name.
            reportViewer.LocalReport.ReportEmbeddedResource = "DaylightAnalysisResults.RDLCs." + CalculationType.DaylightDistribution.ToString() + ".rdlc";

            rptSettings_DaylightDistribution ddSettings = (rptSettings_DaylightDistribution)this.getReportSettings();
            if (ddSettings == null)
                ddSettings = new rptSettings_DaylightDistribution();

            // The source is added before the results check, so on the error path the viewer still
            // holds this empty list and no parameters are set. The source name must match the
            // dataset name in the RDLC.
            ReportDataSource rds = new ReportDataSource("DaylightAnalysisResults_data_resDaylightDistribution", new List<resDaylightDistribution>());
            reportViewer.LocalReport.DataSources.Add(rds);
            if (DAResultDocument.data.getResultSet(CalculationType.DaylightDistribution) != null)
            {
                int index = 0;
                int total = ((resDaylightDistributionSet)DAResultDocument.data.getResultSet(CalculationType.DaylightDistribution)).Results.Count;
                double step = total / 100;
                foreach (resDaylightDistribution res in ((resDaylightDistributionSet)DAResultDocument.data.getResultSet(CalculationType.DaylightDistribution)).Results.Values)
                {
                    // CancellationPending is read again on each pass, so once it turns true the
                    // remaining results are neither drawn nor added, although the loop still runs
                    // to the end.
                    CreateZoneReportObject(reportArgs.CancellationPending, ddSettings.HideImages, res, rds);
                    index++;
                    if (index % step == 0)
                    {
                        // For example, index 3 of 8 gives 37.5, which rounds to 38.
                        int percentComplete = (int)System.Math.Round(((double)index / total) * 100, 0);
                        RaiseProgressChangedEvent(percentComplete, "");
                    }
                }
            }
            else
            {
                setReportError("There are no Daylight Distribution results in this file.");
                return;
            }

            #region add report parameters

            ParameterStorage ps = new ParameterStorage();
            ps.addParameters("HideImages", ddSettings.HideImages);
            ps.addParameters("HideZoneByZoneBreakdown", ddSettings.HideZoneByZoneBreakdown);
            ps.addParameters("HideSummaryTable", ddSettings.HideResultsSummary);
            ps.addParameters("HideRoomReference", false);
            reportViewer.LocalReport.SetParameters(ps.Parameters);

            #endregion
        }
        #endregion

        public void CreateZoneReportObject(bool CancellationPending, bool HideImages, resDaylightDistribution res, ReportDataSource rds)
        {
            if (CancellationPending)
                return;

            #region images
            if (!HideImages)
            {
                ZoneData z = res.ZoneData;
                zonePlan.Zone_data.ClearAll();
                zonePlan.Zone_data.LoadWalls(z.Walls);
                zonePlan.Zone_data.LoadWindows(z.WindowLines);
                zonePlan.DisplaySettings.ColourBar.IsVisible = false;
                zonePlan.DisplaySettings.Edgeoffset = 0;

                res.SetJpegCompression(85);
                // The proposed grid is stored under the percentage display slot, while only the
                // lux display is drawn, so the one image shows the existing grid.
                zonePlan.Zone_data.LightResults[ZoneResultDisplays.WorkPlane_Lux] = res.ExistingLuxGrid.toLightResult();
                zonePlan.Zone_data.LightResults[ZoneResultDisplays.WorkPlane_Lux_PCNT] = res.ProposedLuxGrid.toLightResult();
                zonePlan.DisplayResults(ZoneResultDisplays.WorkPlane_Lux);
                zonePlan.DisplaySettings.Contours.ContourMode = ContourPlotMode.DefinedLevels;
                zonePlan.DisplaySettings.Contours.ContourThickness = 2;

                List<ContourLevel> conLevels = new List<ContourLevel>();
                conLevels.Add(new ContourLevel(0, Color.Black));
                zonePlan.DisplaySettings.Contours.ContourLevels = conLevels;
                // The image is attached to the result object, which is then added to the data
                // source below.
                res.setCurrentReportImageExisting(zonePlan.DrawToImageFile(510, 510));
            }

            #endregion

            ((List<resDaylightDistribution>)rds.Value).Add(res);
        }

        public rptDaylightDistribution() : base()
        {

        }
    }
}
