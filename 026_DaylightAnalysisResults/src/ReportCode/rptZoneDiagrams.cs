/*
 * Builds the zone drawings report. For each zone in the document it draws walls and windows, with
 * no results, to a 510 by 510 image through one shared static ZonePlan, and adds that ZoneData as
 * a row. It then sets file path and saved-time parameters for the existing and proposed model
 * files. Progress is raised about once per hundredth of the zones.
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
    class rptZoneDiagrams : rptBase<rptZoneDiagrams>
    {
        private static ZonePlan zonePlan = new ZonePlan();



        public override void LoadReport(ref ReportViewer reportViewer, LoadReportArgs reportArgs)
        {
            // Lets the local report display images from external sources.
            reportViewer.LocalReport.EnableExternalImages = true;

            //Load the RDLC
            reportViewer.LocalReport.ReportEmbeddedResource = "DaylightAnalysisResults.RDLCs." + MiscReportTypes.ZoneDrawings.ToString() + ".rdlc";

            // The colour bar is hidden once for the whole run, because only geometry is drawn.
            zonePlan.DisplaySettings.ColourBar.IsVisible = false;
            
            //Add Datasource
            ReportDataSource RD = new ReportDataSource("DaylightAnalysisResults_data_ZoneData", new List<ZoneData>());
            reportViewer.LocalReport.DataSources.Add(RD);


            //Create Tables over Zones
            if (DAResultDocument.data.ZoneData != null)
            {
                int i = 0;
                int total = DAResultDocument.data.ZoneData.Values.Count;
                // Integer division floored at 1. For example, 250 zones give 2, so progress fires
                // on every second zone.
                double update = Math.Max(1, total / 100);

                foreach (ZoneData z in DAResultDocument.data.ZoneData.Values)
                {
                    // Cancelling here returns from LoadReport itself, so no parameters are set.
                    if (reportArgs.CancellationPending)
                        return;

                    //LOAD ZONE DATA
                    zonePlan.Zone_data.ClearAll();
                    zonePlan.Zone_data.LoadWalls(z.Walls);
                    zonePlan.Zone_data.LoadWindows(z.WindowLines);

                    //REPORT SETTINGS

                    zonePlan.DisplaySettings.Edgeoffset = 0;
                    // ClearAll and the reload above keep the previous zone's geometry off this
                    // image.
                    z.setCurrentReportImage(zonePlan.DrawToImageFile(510, 510));
                    ((System.Collections.IList)RD.Value).Add(z);
                    i++;

                    if (i % update == 0)
                    {
                        int v = (int)Math.Round((double)i / (double)total * 100, 0);
                        RaiseProgressChangedEvent(v, "");
                    }
                }
            }

            // These parameters are set even when there is no zone data.
            ParameterStorage ps = new ParameterStorage();
            t3dFileInfo ex = DAResultDocument.data.FileInfo.ExistingT3D;
            t3dFileInfo px = DAResultDocument.data.FileInfo.ProposedT3D;
            ps.addParameters("ExistingFilepath", ex.OriginalFilePath);
            ps.addParameters("ProposedFilepath", px.OriginalFilePath);
            // The saved time uses a two-digit year and a 24-hour clock.
            ps.addParameters("ExistingDateModified", ex.DateSaved.ToString("dd/MM/yy HH:mm"));
            ps.addParameters("ProposedDateModified", px.DateSaved.ToString("dd/MM/yy HH:mm"));
            reportViewer.LocalReport.SetParameters(ps.Parameters);
        }
    }
}
