/*
 * Fills a ReportViewer with the EFZ report and supplies summary values for it. LoadReport binds a
 * list of EFZ results and passes each result in the document's EFZ set to CreateZoneReportObject.
 * That method may draw a contoured lux plan onto the result and then appends the result to the
 * list. LoadReport then sets the visibility flags from the saved settings or from defaults.
 * getSummaryProps reads the zone count and the ground lux from the same set. Without EFZ results,
 * LoadReport records an error and returns.
 */
using DaylightAnalysisResults.data;
using DaylightAnalysisResults.Extensions;
using DaylightAnalysisResults.HelperClasses;
using DaylightAnalysisResults.ReportCode.ReportSettings;
using EDSL.Controls.TasDrawZones;
using Microsoft.Reporting.WinForms;
using System;
using System.Collections.Generic;
using ZoneData = DaylightAnalysisResults.data.ZoneData;

namespace DaylightAnalysisResults.ReportCode
{
    public class rptEFZ : rptBase<rptEFZ>
    {
        /// <summary>
        /// This renderer is shared by all zones and all loads, so display settings made for one
        /// zone remain in place for the next. Each drawing starts by calling ClearAll on the zone
        /// data before the new walls and windows are loaded.
        /// </summary>
        private static ZonePlan zonePlan = new ZonePlan();
        #region Overriding Methods
        public override void LoadReport(ref ReportViewer reportViewer, LoadReportArgs reportArgs)
        {
            reportViewer.LocalReport.ReportEmbeddedResource = "DaylightAnalysisResults.RDLCs." + CalculationType.EFZ.ToString() + ".rdlc";

            // Null means no settings were saved, so defaults apply. A settings object of any other
            // type makes this cast throw.
            rptSettings_EFZ dfSettings = (rptSettings_EFZ)this.getReportSettings();
            if (dfSettings == null)
                dfSettings = new rptSettings_EFZ();

            ReportDataSource rds = new ReportDataSource("DaylightAnalysisResults_data_resEFZ", new List<resEFZ>());
            reportViewer.LocalReport.DataSources.Add(rds);
            if (DAResultDocument.data.getResultSet(CalculationType.EFZ) != null)
            {
                int index = 0;
                int total = ((resEFZset)DAResultDocument.data.getResultSet(CalculationType.EFZ)).Results.Count;
                double step = total / 100;
                foreach (resEFZ res in ((resEFZset)DAResultDocument.data.getResultSet(CalculationType.EFZ)).Results.Values)
                {
                    // CancellationPending is read on every pass. Once it is true, the remaining
                    // results are skipped but are still counted for progress.
                    CreateZoneReportObject(reportArgs.CancellationPending, dfSettings.HideImages, res, rds);
                    index++;
                    if (index % step == 0)
                    {
                        // For example, result 5 of 12 gives 41.67, which rounds to 42.
                        int percentComplete = (int)Math.Round(((double)index / total) * 100, 0);
                        RaiseProgressChangedEvent(percentComplete, "");
                    }
                }
            }
            else
            {
                setReportError("There are no EFZ results in this file.");
                return;
            }

            #region add report parameters

            ParameterStorage ps = new ParameterStorage();
            ps.addParameters("HideZoneByZoneBreakdown", dfSettings.HideZoneByZoneBreakdown);
            ps.addParameters("HideSummaryTable", dfSettings.HideResultsSummary);
            ps.addParameters("HideImages", dfSettings.HideImages);
            ps.addParameters("HideRoomReference", false);
            reportViewer.LocalReport.SetParameters(ps.Parameters);

            #endregion
        }

        /// <summary>
        /// If the EFZ set is missing, the cast yields null and reading Results.Count throws, so the
        /// catch returns an empty list. The exception is only written to the console.
        /// </summary>
        public override List<SummaryProperty> getSummaryProps()
        {
            List<SummaryProperty> p = new List<SummaryProperty>();
            try
            {
                int noZones = ((resEFZset)DAResultDocument.data.getResultSet(CalculationType.EFZ)).Results.Count;
                double groundLux = ((resEFZset)DAResultDocument.data.getResultSet(CalculationType.EFZ)).GroundLux;


                p.Add(new SummaryProperty("Number of zones", noZones.ToString()));
                // Math.Round uses banker's rounding by default, so a ground lux of 2.5 becomes 2
                // and 3.5 becomes 4.
                p.Add(new SummaryProperty("Ground lux", Math.Round(groundLux, 0).ToString()));
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }

            return p;
        }
        #endregion

        public void CreateZoneReportObject(bool CancellationPending, bool HideImages, resEFZ res, ReportDataSource rds)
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
                zonePlan.Zone_data.LightResults[ZoneResultDisplays.WorkPlane_Lux] = res.ExistingLuxGrid.toLightResult();
                // The proposed grid sits in the percentage slot, while the layer that is displayed
                // and drawn is the existing lux grid.
                zonePlan.Zone_data.LightResults[ZoneResultDisplays.WorkPlane_Lux_PCNT] = res.ProposedLuxGrid.toLightResult();
                zonePlan.DisplayResults(ZoneResultDisplays.WorkPlane_Lux);
                zonePlan.DisplaySettings.Contours.ContourMode = ContourPlotMode.DefinedLevels;
                zonePlan.DisplaySettings.Contours.ContourThickness = 2;

                // A single black contour at level 0 replaces any contour levels left on the shared
                // renderer from an earlier zone.
                List<ContourLevel> conLevels = new List<ContourLevel>();
                conLevels.Add(new ContourLevel(0, System.Drawing.Color.Black));
                zonePlan.DisplaySettings.Contours.ContourLevels = conLevels;
                res.setCurrentReportImageExisting(zonePlan.DrawToImageFile(510, 510));
            }

            #endregion

            ((List<resEFZ>)rds.Value).Add(res);
        }

        public rptEFZ() : base()
        {

        }
    }
}
