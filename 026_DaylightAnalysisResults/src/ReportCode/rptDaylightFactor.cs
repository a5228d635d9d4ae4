/*
 * Fills a ReportViewer with the Daylight Factor report. LoadReport selects the RDLC, binds a list
 * of results as the data source and passes each result in the document's Daylight Factor set to
 * CreateZoneReportObject. Unless images are hidden, that method draws two plan images per zone on
 * a shared renderer, one for the existing grid and one for the proposed grid, and stores both on
 * the result before adding it to the list. Report flags follow the saved settings or defaults, and
 * if the set is missing only an error is recorded.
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
    public class rptDaylightFactor : rptBase<rptDaylightFactor>
    {
        private static ZonePlan zonePlan = new ZonePlan();

        #region Overriding Methods
        public override void LoadReport(ref ReportViewer reportViewer, LoadReportArgs reportArgs)
        {
            reportViewer.LocalReport.ReportEmbeddedResource = "DaylightAnalysisResults.RDLCs." + CalculationType.DaylightFactor.ToString() + ".rdlc";

            // A null settings object means none was saved, so defaults are used. A settings object
            // of another type makes this cast throw.
            rptSettings_DaylightFactor dfSettings = (rptSettings_DaylightFactor)this.getReportSettings();
            if (dfSettings == null)
                dfSettings = new rptSettings_DaylightFactor();

            // This is added before the results check, so on the error path the viewer keeps an
            // empty source and receives no parameters.
            ReportDataSource rds = new ReportDataSource("DaylightAnalysisResults_data_resDaylightFactor", new List<resDaylightFactor>());
            reportViewer.LocalReport.DataSources.Add(rds);
            if (DAResultDocument.data.getResultSet(CalculationType.DaylightFactor) != null)
            {
                int index = 0;
                int total = ((resDaylightFactorSet)DAResultDocument.data.getResultSet(CalculationType.DaylightFactor)).Results.Values.Count;
                double step = total / 100;
                foreach (resDaylightFactor res in ((resDaylightFactorSet)DAResultDocument.data.getResultSet(CalculationType.DaylightFactor)).Results.Values)
                {
                    CreateZoneReportObject(reportArgs.CancellationPending, dfSettings.HideImages, res, rds);
                    index++;
                    if (index % step == 0)
                    {
                        int percentComplete = (int)System.Math.Round(((double)index / total) * 100, 0);
                        RaiseProgressChangedEvent(percentComplete, "");
                    }
                }
            }
            else
            {
                setReportError("There are no Daylight Factor results in this file.");
                return;
            }

            #region add report parameters

            ParameterStorage ps = new ParameterStorage();
            ps.addParameters("HideImages", dfSettings.HideImages);
            ps.addParameters("HideZoneByZoneBreakdown", dfSettings.HideZoneByZoneBreakdown);
            ps.addParameters("HideSummaryTable", dfSettings.HideResultsSummary);
            // This report never hides the room reference.
            ps.addParameters("HideRoomReference", false);
            reportViewer.LocalReport.SetParameters(ps.Parameters);
            #endregion
        }

        #endregion

        public void CreateZoneReportObject(bool CancellationPending, bool HideImages, resDaylightFactor res, ReportDataSource rds)
        {

            // Returning here leaves the result out of the data source, so a cancelled load
            // produces a partial list.
            if (CancellationPending)
                return;

            #region images
            if (!HideImages)
            {
                ZoneData z = res.ZoneData;              
                zonePlan.Zone_data.ClearAll();
                zonePlan.Zone_data.LoadWalls(z.Walls);
                zonePlan.Zone_data.LoadWindows(z.WindowLines);
                zonePlan.DisplaySettings.ColourBar.SetColourMap(ColourMaps.BlueRed);
                zonePlan.DisplaySettings.Edgeoffset = 0;
                // Both images share one scale, from 0 to the larger of the two maximum point
                // factors, so their colours can be compared directly. For maxima of 4.2 and 6.8,
                // the bar runs from 0 to 6.8.
                zonePlan.DisplaySettings.ColourBar.SetModeStatic(0, Math.Max(res.ExistingMaxPointDF, res.ProposedMaxPointDF));
                res.SetJpegCompression(85);
                zonePlan.Zone_data.LightResults[ZoneResultDisplays.WorkPlane_DF] = res.ExistingDFResultsGrid;
                zonePlan.DisplayResults(ZoneResultDisplays.WorkPlane_DF);
                res.setCurrentReportImageExisting(zonePlan.DrawToImageFile(359, 359));
                // Only the grid is swapped before redrawing, so the second image reuses the walls,
                // windows and colour range loaded for the existing image.
                zonePlan.Zone_data.LightResults[ZoneResultDisplays.WorkPlane_DF] = res.ProposedDFResultsGrid;
                zonePlan.DisplayResults(ZoneResultDisplays.WorkPlane_DF);
                res.setCurrentReportImageProposed(zonePlan.DrawToImageFile(359, 359));
            }

            #endregion

            ((List<resDaylightFactor>)rds.Value).Add(res);
        }

        public rptDaylightFactor() : base()
        {

        }
    }
}
