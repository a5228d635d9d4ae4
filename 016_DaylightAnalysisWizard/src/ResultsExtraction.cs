/*
 * Copies daylight-analysis results from an existing and a proposed model into one
 * DAResultDocument. PopulateData fills the file information and then runs each extraction step in
 * a fixed order: APSH, EFZ, zone geometry, daylight distribution, average daylight factor,
 * permanent overshadowing and VSC. Each step scans the zones of both models and stores results
 * keyed by zone name, so same-named zones from the two models end up as one result with an
 * existing side and a proposed side. Windows from the two models are matched by location within a
 * margin, not by reference. Progress goes out through the ProgressUpdate event, and zone geometry
 * is read from a generated TBD document through a name lookup cached in static fields.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Threading;
using System.Windows.Forms;

using DaylightAnalysis;
using DaylightAnalysisResults.data;
using CYDAFEN.ReportGenerator;
using Wz =  DaylightAnalysisWizard.ResultExtraction;

namespace DaylightAnalysisWizard {
    static partial class ResultsExtraction {
        /// <summary>
        /// Building GUID of the TBD document that zoneLookup was built from; getZoneByName compares
        /// it with the document it is given to decide whether to rebuild the lookup.
        /// </summary>
        private static Guid lastTBDguid;
        
        public delegate void ProgressUpdateHandler(Wz.ProgressMessage message);
        public static event ProgressUpdateHandler ProgressUpdate;

        /// <summary>
        /// Static cache of TBD zones by name for a single building, filled lazily by getZoneByName
        /// and kept between calls.
        /// </summary>
        static Dictionary<string, TBD.zone> zoneLookup = new Dictionary<string, TBD.zone>();

        /// <summary>
        /// An exception thrown by a subscriber is written to the console and swallowed, so a
        /// failing progress handler does not stop extraction.
        /// </summary>
        private static void RaiseProgressUpdateEvent(Wz.ProgressMessage message) {
            if (ProgressUpdate == null) {
                return;//nothing to do - no one is listing
            }
            try {
                ProgressUpdate(message);
            }
            catch (Exception e) {
                Console.WriteLine("COULD NOT RAISE PROGRESS EVENT: " + e.Message);
            }
        }

        /// <summary>
        /// Wraps text, percentage and stage into a ProgressMessage for the main overload.
        /// </summary>
        private static void RaiseProgressUpdateEvent(string message, int value, Wz.ExtractStage stage) {
            RaiseProgressUpdateEvent(new Wz.ProgressMessage(message, value, stage));
        }


        /// <summary>
        /// Every step works on the same document; a step that finds no results for its calculation
        /// type usually adds no result set, although the VSC step always adds one.
        /// </summary>
        public static void PopulateData(ref DAResultDocument doc, WizardIO wizData) {
            //Populate the file information
            doc.FileInfo.ExistingT3D = new t3dFileInfo(wizData.ExistingT3D);
            doc.FileInfo.ProposedT3D = new t3dFileInfo(wizData.ProposedT3D);
            // The save time is the moment of extraction, not the time either model file was
            // written.
            doc.FileInfo.LastSaved = DateTime.Now;


            APSH(wizData, ref doc);

            EFZ(wizData, ref doc);

            // Blocks until the TBD document is generated, so the later steps run only after the
            // geometry export has finished.
            ZoneData_Start(wizData, ref doc);

            DaylightDistribution(wizData, ref doc);

            AverageDaylightFactor(wizData, ref doc);

            PermanentOvershadowing(wizData, ref doc);

            VSC(wizData, ref doc);
        }

        /// <summary>
        /// Returns without adding anything when no weather year is set. Otherwise it pairs zones
        /// whose windows carry annual sunny hours, then writes one winResAPSH for each distinct
        /// window location in each pair, holding the existing and proposed annual and winter
        /// counts.
        /// </summary>
        private static void APSH(WizardIO data, ref DAResultDocument doc) { 
            if (data.WeatherYear == null) { 
                return;//No weather, we can't export APSH results
            }

            // Existing zones come first and proposed zones after them; addmergeZonePairs puts each
            // zone into the slot for its own model type.
            List<Zone> AvailableZones = new List<Zone>();
            AvailableZones.AddRange(data.ExistingT3D.Zones.Values);
            AvailableZones.AddRange(data.ProposedT3D.Zones.Values);

            Dictionary<String, ZonePair> ZonePairs = new Dictionary<string, ZonePair>();

            RaiseProgressUpdateEvent("APSH (Finding results)", 0, Wz.ExtractStage.ExportAPSH);
            foreach (Zone curZone in AvailableZones) {
                if (!curZone.hasWindowData) {
                    continue;//This zone has no window data, so no daylight data
                }

                //Check if any windows have APSH data first
                bool hasAPSHdata = false;
                foreach (Window curWindow in curZone.Windows.Values) {
                    // A zone qualifies if at least one window has an annual sunny hours count;
                    // windows without one are filtered out later, location by location.
                    if (curWindow.APSH.AnnualSunnyHoursCount != null) {
                        hasAPSHdata = true;
                        break;
                    }
                }

                if (!hasAPSHdata) {
                    continue;// This zone has no windows with daylight data
                }

                //Get the current ZonePair, or create a new one if it doesn't already exist
                addmergeZonePairs(ZonePairs, curZone);
            }

            resAPSHSet cSet = null;
            //Create a new APSH results set
            if (doc.getResultSet(CalculationType.APSH) == null) {
                cSet = new resAPSHSet();
                cSet.Weather = new WeatherSet(data.WeatherYear);

                // The totals are read from the first window with sunny hours in the first pair's
                // existing zone, or its proposed zone when it has no existing zone, on the basis
                // that they match for every window.
                if (ZonePairs != null && ZonePairs.Values.Count > 0) { //Get some meta data about the whole thing first. Will be displayed together on results
                    //Grab the first window and check - all this data should be identical for all windows
                    foreach (Window cWindow in (ZonePairs.First().Value.ExistingZone ?? ZonePairs.First().Value.ProposedZone).Windows.Values) {
                        if (cWindow.APSH.SunnyHours != null) {
                            cSet.TotalAnnualSunnyHours = cWindow.APSH.TotalPotentialSunnyHours;
                            cSet.PotentialAnnualSunnyHours = cWindow.APSH.PotentialAnnualSunnyHours;
                            break;
                        }
                    }
                }
                // The set is registered even when no zone pair qualified, so whenever weather is
                // present the document can hold an APSH set with no results.
                doc.setResultsSet(CalculationType.APSH, cSet);
            }
            else { 
                cSet = ((resAPSHSet) doc.getResultSet(CalculationType.APSH));
            }

            //For every available zone pair...
            foreach (ZonePair curZonePair in ZonePairs.Values) {
                //get all load windows (For which there is probably results)
                Dictionary<WindowLocation, Window> windows = getZonePairsWindows(curZonePair);

                // i counts saved windows for this pair only, so progress starts again for every
                // pair; for example, with 4 windows, saving the second gives round(2 / 4.0 * 100)
                // = 50.
                int i = 0;
                foreach (Window curWindow in windows.Values) {
                    int existingHours = 0;
                    int proposedHours = 0;
                    int WinterExistingHours = 0;
                    int WinterProposedHours = 0;
                    winResAPSH thisResult = new winResAPSH();


                    Window existingWin = null;
                    Window proposedWin = null;

                    if (curZonePair.ExistingZone != null) {
                        // The merged window may come from either model, so its location is looked
                        // up again in both zones to get each side's own window, using
                        // Window.GeometryMargin as the tolerance.
                        existingWin = curZonePair.ExistingZone.getWindowViaCoordinates(curWindow.Location, Window.GeometryMargin);
                    }

                    if (curZonePair.ProposedZone != null) {
                        proposedWin = curZonePair.ProposedZone.getWindowViaCoordinates(curWindow.Location, Window.GeometryMargin);
                    }

                    //Don't even both if there are no results in either window
                    if ((existingWin == null || existingWin.APSH.AnnualSunnyHoursCount == null) && (proposedWin == null || proposedWin.APSH.AnnualSunnyHoursCount == null)) {
                        continue;
                    }

                    if (existingWin != null) {
                        existingHours = (int)existingWin.APSH.AnnualSunnyHoursCount;
                        WinterExistingHours = (int)existingWin.APSH.WinterSunnyHoursCount;
                        thisResult.WindowReferenceExisting = existingWin.WindowReference;
                        thisResult.AnnualHoursExisting = existingHours;
                        thisResult.WinterHoursExisting = WinterExistingHours;
                    }

                    if (proposedWin != null) {
                        proposedHours = (int)proposedWin.APSH.AnnualSunnyHoursCount;
                        WinterProposedHours = (int)proposedWin.APSH.WinterSunnyHoursCount;
                        thisResult.WindowReferenceProposed = proposedWin.WindowReference;
                        thisResult.AnnualHoursProposed = proposedHours;
                        thisResult.WinterHoursProposed = WinterProposedHours;
                    }

                    thisResult.setParentZoneName(curZonePair.Zone.Name);
                    if (existingWin != null) {
                        thisResult.AnnualSunnyHoursExisting = existingWin.APSH.SunnyHours;
                    }
                    if (proposedWin != null) {
                        thisResult.AnnualSunnyHoursProposed = proposedWin.APSH.SunnyHours;
                    }

                    cSet.Results.Add(thisResult);
                    int progressState = (int)Math.Round((++i / (windows.Values.Count * 1.0)) * 100, 0);
                    RaiseProgressUpdateEvent("APSH (Saving Results)", progressState, Wz.ExtractStage.ExportAPSH);
                }
            }
        }

        /// <summary>
        /// Pairs zones that have at least one window with a VSC value, then goes through every
        /// distinct window location across all pairs and records the existing and proposed VSC and
        /// window references for it.
        /// </summary>
        private static void VSC(WizardIO data, ref DAResultDocument doc) {
            List<Zone> AvailableZones = new List<Zone>();
            AvailableZones.AddRange(data.ExistingT3D.Zones.Values);
            AvailableZones.AddRange(data.ProposedT3D.Zones.Values);

            Dictionary<String, ZonePair> ZonePairs = new Dictionary<string, ZonePair>();

            RaiseProgressUpdateEvent("VSC (Finding Results)", 0, Wz.ExtractStage.ExportVSC);
            foreach (Zone curZone in AvailableZones) {
                if (!curZone.hasWindowData) {
                    continue;//This zone has no window data, so no daylight data
                }

                //Check if any windows have VSC data first
                bool hasVSCData = false;
                foreach (Window curWindow in curZone.Windows.Values) {
                    if (curWindow.VSC.HasValue) {
                        hasVSCData = true;
                        break;
                    }
                }

                if (!hasVSCData) {
                    continue;// This zone has no windows with daylight data
                }

                //Get the current ZonePair, or create a new one if it doesn't already exist
                addmergeZonePairs(ZonePairs, curZone);
            }

            resVSCSet cSet = null;
            //Create a new VSC results set
            if (doc.getResultSet(CalculationType.VSC) == null) {
                cSet = new resVSCSet();
                doc.setResultsSet(CalculationType.VSC, cSet);
            }
            else {
                cSet = ((resVSCSet)doc.getResultSet(CalculationType.VSC));
            }

            //foreach Window (May be in existing, proposed, or both)
            foreach (Window curWindow in getAllWindows(ZonePairs)) {
                if (!curWindow.VSC.HasValue) {
                    continue;
                }

                resVSC thisResult = new resVSC();

                // The zone name comes from whichever model's window survived the merge; for a
                // shared location that is the existing window.
                thisResult.setParentZoneName(curWindow.ParentZone.Name);
                
                int progressState = 0;

                //Get the existing and proposed versions if they exist
                foreach (ZonePair curZonePair in ZonePairs.Values) {
                    //Does the ZonePair have any windows at all? If not, skip this zone pair and go to the next one
                    if ((curZonePair.ExistingZone == null || curZonePair.ExistingZone.getWindowViaCoordinates(curWindow.Location, Window.GeometryMargin) == null) && 
                        (curZonePair.ProposedZone == null || curZonePair.ProposedZone.getWindowViaCoordinates(curWindow.Location, Window.GeometryMargin) == null)) {
                        continue;
                    }

                    if (curZonePair.ExistingZone != null) {
                        Window existingWin = curZonePair.ExistingZone.getWindowViaCoordinates(curWindow.Location, Window.GeometryMargin);
                        if (existingWin != null) {
                            // The reference is recorded even when that side has no VSC value, in
                            // which case VSCExisting stays unset.
                            thisResult.ExistingWindowReference = existingWin.WindowReference;
                            if (existingWin.VSC.HasValue) {
                                thisResult.VSCExisting = (float)existingWin.VSC;
                            }
                        }
                    }

                    if (curZonePair.ProposedZone != null) {
                        Window proposedWin = curZonePair.ProposedZone.getWindowViaCoordinates(curWindow.Location, Window.GeometryMargin);
                        if (proposedWin != null) {
                            // As on the existing side, the proposed reference is kept even without
                            // a proposed VSC value.
                            thisResult.ProposedWindowReference = proposedWin.WindowReference;
                            if (proposedWin.VSC.HasValue) {
                                thisResult.VSCProposed = (float)proposedWin.VSC;
                            }
                        }
                    }
                }
                //Update progress state
                progressState = (int)Math.Round((++progressState / ZonePairs.Values.Count) * 100.0, 0);
                RaiseProgressUpdateEvent("VSC (Saving Results)", progressState, Wz.ExtractStage.ExportVSC);

                cSet.Results.Add(thisResult);

            }
        }

        /// <summary>
        /// Stores each zone's equivalent first zone lux grid under the zone name, in the existing
        /// or proposed slot according to the zone's model type. The set is attached to the document
        /// only when at least one zone has such a result.
        /// </summary>
        private static void EFZ(WizardIO data, ref DAResultDocument doc) { 
            List<Zone> AvailableZones = new List<Zone>();
            AvailableZones.AddRange(data.ExistingT3D.Zones.Values);
            AvailableZones.AddRange(data.ProposedT3D.Zones.Values);

            resEFZset cSet = new resEFZset();

            RaiseProgressUpdateEvent("EFZ (Finding & Saving Results)", 0, Wz.ExtractStage.ExportEFZ);
            foreach (Zone curZone in AvailableZones) {
                if(curZone.DaylightResults.EquivalentFirstZone != null) { 
                    //If no doc for results, make one
                    if(doc.getResultSet(CalculationType.EFZ) == null) { 
                        doc.setResultsSet(CalculationType.EFZ, cSet);
                    }

                    // The first zone seen with a name creates the entry and supplies its
                    // calculation settings; existing zones are scanned first, so they win for
                    // shared names. GroundLux is overwritten for each new name: with existing A,
                    // existing B and proposed A, the set keeps B's value.
                    if (!cSet.Results.ContainsKey(curZone.Name)) {
                        cSet.Results.Add(curZone.Name, new resEFZ(curZone.Name));
						((resGenericLitAreaResult)cSet.Results[curZone.Name]).CalcSettings = new wrDaylightSettings(curZone.DaylightResults.EquivalentFirstZoneSettings);
                        cSet.GroundLux = curZone.DaylightResults.EquivalentFirstZone.ExternalGroundLux;

                    }

                    // A same-named existing zone and proposed zone fill the two grids of one
                    // entry.
                    if (curZone.ParentDocument.ModelType == T3DType.Existing) { 
                        ((resGenericLitAreaResult)cSet.Results[curZone.Name]).ExistingLuxGrid = 
							new wrLuxGrid(curZone.DaylightResults.EquivalentFirstZone);                    }
                    else {
                        ((resGenericLitAreaResult)cSet.Results[curZone.Name]).ProposedLuxGrid =
							new wrLuxGrid(curZone.DaylightResults.EquivalentFirstZone);
                    }
                    


                    
                }
            }
        }

        /// <summary>
        /// Follows the same pattern as EFZ for daylight distribution grids: one entry per zone
        /// name, settings from the first zone seen, and the grid placed by model type. This step
        /// sets no set-level ground lux.
        /// </summary>
        private static void DaylightDistribution(WizardIO data, ref DAResultDocument doc) {
            List<Zone> AvailableZones = new List<Zone>();
            AvailableZones.AddRange(data.ExistingT3D.Zones.Values);
            AvailableZones.AddRange(data.ProposedT3D.Zones.Values);

            resDaylightDistributionSet cSet = new resDaylightDistributionSet();

            RaiseProgressUpdateEvent("Finding & Saving Results", 0, Wz.ExtractStage.ExportDD);
            foreach (Zone curZone in AvailableZones) {
                if (curZone.DaylightResults.DaylightDistributionGrid != null) {
                    //If no doc for results, make one
                    if (doc.getResultSet(CalculationType.DaylightDistribution) == null) {
                        doc.setResultsSet(CalculationType.DaylightDistribution, cSet);
                    }

                    if (!cSet.Results.ContainsKey(curZone.Name)) {
                        cSet.Results.Add(curZone.Name, new resDaylightDistribution(curZone.Name));
						((resGenericLitAreaResult)cSet.Results[curZone.Name]).CalcSettings = new wrDaylightSettings(curZone.DaylightResults.DaylightDistributionSettings);
					}

                    if (curZone.ParentDocument.ModelType == T3DType.Existing) {
                        ((resGenericLitAreaResult)cSet.Results[curZone.Name]).ExistingLuxGrid =
							new wrLuxGrid(curZone.DaylightResults.DaylightDistributionGrid);
					}
                    else {
                        ((resGenericLitAreaResult)cSet.Results[curZone.Name]).ProposedLuxGrid =
							new wrLuxGrid(curZone.DaylightResults.DaylightDistributionGrid);
                    }
                }
            }
        }

        /// <summary>
        /// Records each zone's total lit hours grid for permanent overshadowing. The time window
        /// and interval come from the stored user settings and apply to the whole set; unlike the
        /// other area results, no per-zone calculation settings are stored.
        /// </summary>
        private static void PermanentOvershadowing(WizardIO data, ref DAResultDocument doc) {

            List<Zone> AvailableZones = new List<Zone>();
            AvailableZones.AddRange(data.ExistingT3D.Zones.Values);
            AvailableZones.AddRange(data.ProposedT3D.Zones.Values);
            
            resPOSet cSet = new resPOSet();
            // The settings are read at extraction time, so the saved set reflects the current
            // start and end time and interval, whatever they were when the results were
            // calculated.
            UserSettings usrSettings = UserSettings.get();
            cSet.Settings = new POSettings(usrSettings.PO_StartHour, usrSettings.PO_EndHour, usrSettings.PO_StartMinute, usrSettings.PO_EndMinute, usrSettings.PO_Interval_Minutes);

            RaiseProgressUpdateEvent("Finding & Saving Results", 0, Wz.ExtractStage.ExportPO);
            foreach (Zone curZone in AvailableZones) {
                //Only save result sets where there are actually results
                if (curZone.DaylightResults.hasPOResults) {
                    //If no doc for results, make one
                    if (doc.getResultSet(CalculationType.PermenantOvershadowing) == null) {
                        doc.setResultsSet(CalculationType.PermenantOvershadowing, cSet);
                    }

                    if (!cSet.Results.ContainsKey(curZone.Name)) {
                        cSet.Results.Add(curZone.Name, new resPO(curZone.Name));
                       
                    }

                    if (curZone.ParentDocument.ModelType == T3DType.Existing) {
                        ((resGenericLitAreaResult)cSet.Results[curZone.Name]).ExistingLuxGrid =
							new wrLuxGrid(curZone.DaylightResults.getTotalLitHoursGrid());
                    }
                    else {
                        ((resGenericLitAreaResult)cSet.Results[curZone.Name]).ProposedLuxGrid =
							new wrLuxGrid(curZone.DaylightResults.getTotalLitHoursGrid());
                    }
                }
            }
        }

        /// <summary>
        /// Generates a TBD document from the existing model only, then adds one ZoneData per used
        /// zone name, with wall and window outlines taken from that TBD document and windows paired
        /// with the matching window reference from the other model.
        /// </summary>
        private static void ZoneData_Start(WizardIO data, ref DAResultDocument doc) {
            p_genObj = new objTBDGen(data.ExistingT3D.nativeT3DDocument);
            // TAS messages during generation are passed on as ExportTBD progress through
            // TasMessageRecievedEventHandler.
            p_genObj.watcher.TasMessageRecieved += new EDSL.Controls.WinMessageInterceptor.TasMessageRecievedHandler(TasMessageRecievedEventHandler);
            p_genObj.GenerateTBD(openMode.EXISTING, true);
        
            // Pumps the Windows message queue every 200 ms while waiting, so the UI and the
            // message interceptor keep running until generation reports that it is complete.
            while (! p_genObj.isGenerated) {
                Application.DoEvents();
                Thread.Sleep(200); //Wait a couple of mseconds between checking if we are done
            }

            List<Dictionary<Guid, Zone>> zoneGroups = new List<Dictionary<Guid, Zone>>();
            // Existing zones are processed first, so for a name found in both models the existing
            // zone supplies the ZoneData and the proposed zone is skipped by the ContainsKey
            // check.
            zoneGroups.Add(data.ExistingT3D.Zones);
            zoneGroups.Add(data.ProposedT3D.Zones);

            RaiseProgressUpdateEvent("Exporting Geometry", 0, Wz.ExtractStage.ExportGeometry);
            foreach (Dictionary<Guid, Zone> zoneKeys in zoneGroups) {
                foreach (Zone curZone in zoneKeys.Values) {
                    if (curZone.IsUsed && !doc.ZoneData.ContainsKey(curZone.Name)) {
                        ZoneData zoneData = new ZoneData(curZone);
                        List<EDSL.Controls.TasDrawZones.TasLine> surfaceLines = null, windowLines;

                        // The entry is added before the geometry lookup, so a zone that later hits
                        // a mismatch stays in doc.ZoneData with no walls or windows.
                        doc.ZoneData.Add(zoneData.Name, zoneData);

                        try {
                            // The TBD document was generated from the existing model, so a zone
                            // that exists only in the proposed model is not found and
                            // getZoneByName throws T3DMismatchException.
                            surfaceLines = objTasPlanHelper.FindSurfaces(getZoneByName(p_genObj.tbddoc, zoneData.Name), EDSL.Controls.TasDrawZones.SurfaceTypes.WALL);
                        }
                        catch (T3DMismatchException e) {
                           	Console.WriteLine("Zone mismatch: " + e.Message);
                            continue;//As zone mismatch handling isn't fully implemented, we skip any zones that don't match.
                        }
                        // Uses the same name that the wall lookup just resolved, so this call
                        // finds the zone.
                        windowLines = objTasPlanHelper.FindSurfaces(getZoneByName(p_genObj.tbddoc, zoneData.Name), EDSL.Controls.TasDrawZones.SurfaceTypes.WINDOW);

                        foreach (EDSL.Controls.TasDrawZones.TasLine curSurfaceLine in surfaceLines) {
                            zoneData.Walls.Add(new wrTasLine(curSurfaceLine));
                        }

                        foreach (EDSL.Controls.TasDrawZones.TasLine curWindowLine in windowLines) {
                            zoneData.WindowLines.Add(new wrTasLine(curWindowLine));
                        }

                        foreach (Window curWindow in curZone.Windows.Values) {
                            //if curZone is existing, get the window as declared in the proposed model
                            if (curZone.ParentDocument.ModelType == T3DType.Existing) {
                                // Existing windows carry the reference of the proposed window at
                                // the same location within 0.01; the name stays null when there is
                                // no same-named proposed zone or no window at that spot.
                                Zone ProposedZone = data.ProposedT3D.getZone(curZone.Name);
                                Window ProposedWindow = null;

                                if (ProposedZone != null) {
                                    ProposedWindow = ProposedZone.getWindowViaCoordinates(curWindow.Location, 0.01);
                                }

                                string ProposedWindowName = null;

                                if (ProposedWindow != null) {
                                    ProposedWindowName = ProposedWindow.WindowReference;
                                }

                                zoneData.Windows.Add(new wrWindow(curWindow, ProposedWindowName));
                            }
                            else {
                                //if curZone is proposed, get the window as declared in the existing model - seeing as it isn't saved normally
                                Zone ExistingZone = data.ExistingT3D.getZone(curZone.Name);
                                Window ExistingWindow = null;

                                if (ExistingZone != null) {
                                    ExistingWindow = ExistingZone.getWindowViaCoordinates(curWindow.Location, 0.01);
                                }
                                else { ExistingWindow = curWindow; }

                                zoneData.Windows.Add(new wrWindow(ExistingWindow, curWindow.WindowReference));
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same pattern as EFZ for daylight factor grids, except that a grid with an empty V array
        /// counts as having no result.
        /// </summary>
        private static void AverageDaylightFactor(WizardIO data, ref DAResultDocument doc) {
            List<Zone> AvailableZones = new List<Zone>();
            AvailableZones.AddRange(data.ExistingT3D.Zones.Values);
            AvailableZones.AddRange(data.ProposedT3D.Zones.Values);
            
            resDaylightFactorSet cSet = new resDaylightFactorSet();

            RaiseProgressUpdateEvent("Finding & Saving", 0, Wz.ExtractStage.ExportDF);
            foreach (Zone curZone in AvailableZones) {
                if(curZone.DaylightResults.DaylightFactorGrid != null && curZone.DaylightResults.DaylightFactorGrid.V.Length != 0) { 
                    //If no doc for results, make one
                    if(doc.getResultSet(CalculationType.DaylightFactor) == null) { 
                        doc.setResultsSet(CalculationType.DaylightFactor, cSet);
                    }

                    if (!cSet.Results.ContainsKey(curZone.Name)) {
                        cSet.Results.Add(curZone.Name, new resDaylightFactor(curZone.Name));
						((resGenericLitAreaResult)cSet.Results[curZone.Name]).CalcSettings = new wrDaylightSettings(curZone.DaylightResults.DaylightFactorSettings);
                    }

                    if (curZone.ParentDocument.ModelType == T3DType.Existing) { 
                        ((resGenericLitAreaResult)cSet.Results[curZone.Name]).ExistingLuxGrid = 
							new wrLuxGrid(curZone.DaylightResults.DaylightFactorGrid);                    }
                    else {
                        ((resGenericLitAreaResult)cSet.Results[curZone.Name]).ProposedLuxGrid =
							new wrLuxGrid(curZone.DaylightResults.DaylightFactorGrid);
                    }
                }
            }
        }

        /// <summary>
        /// Pairs zones by name: each name maps to one ZonePair, and each slot is filled by the
        /// first zone of that model type with that name, so later duplicates are ignored. Existing
        /// "Kitchen" and then proposed "Kitchen" give one pair with both slots filled; a zone only
        /// in the proposed model leaves ExistingZone null.
        /// </summary>
        private static void addmergeZonePairs(Dictionary<String, ZonePair> zonePairs, Zone curZone) {
            ZonePair zoneSet = null;
            //Get existing, or create new, zone pair
            if (zonePairs.ContainsKey(curZone.Name)) {
                zoneSet = zonePairs[curZone.Name];
            }
            else {
                zoneSet = new ZonePair(null, null);
            }

            //Add zone to the right group
            if (curZone.ParentDocument.ModelType == T3DType.Existing) {
                if (zoneSet.ExistingZone == null) {
                    zoneSet.ExistingZone = curZone;
                }
            }
            else {
                if (zoneSet.ProposedZone == null) {
                    zoneSet.ProposedZone = curZone;
                }
            }

            //Add to data structure
            if (!zonePairs.ContainsKey(curZone.Name)) {
                zonePairs.Add(curZone.Name, zoneSet);
            }
        }

        /// <summary>
        /// Collects the distinct window locations of one pair: every existing window under its
        /// exact location, then each proposed window whose location is not within GeometryMargin of
        /// one already collected. Where both models have a window, the existing one is kept.
        /// </summary>
        private static Dictionary<WindowLocation, Window> getZonePairsWindows(ZonePair curZonePair) { 
            Dictionary<WindowLocation,Window> windows = new Dictionary<WindowLocation, Window>();
            //Add windows from existing
            if (curZonePair.ExistingZone != null) {
                foreach (KeyValuePair<String, Window> thisWindow in curZonePair.ExistingZone.Windows) {
                    windows.Add(thisWindow.Value.Location, thisWindow.Value);
                }
            }

            //Add windows from proposed, if not already existing
            if (curZonePair.ProposedZone != null) {
                foreach (KeyValuePair<String, Window> thisWindow in curZonePair.ProposedZone.Windows) {
                    bool windowExists = false;
                    foreach (WindowLocation winLocation in windows.Keys) {
                        if (thisWindow.Value.Location.Equals(winLocation, Window.GeometryMargin)) {
                            windowExists = true;
                        }
                    }
                    if (!windowExists) {
                        windows.Add(thisWindow.Value.Location, thisWindow.Value);
                    }
                }
            }

            return windows;
        }

        /// <summary>
        /// Indexes the building's zones by name on demand, calling GetZone with indexes from 0
        /// upward until it returns null. A name that is not found raises T3DMismatchException,
        /// which ZoneData_Start catches in order to skip that zone.
        /// </summary>
        private static TBD.zone getZoneByName(TBD.TBDDocument doc, string name) { 
            //replace the zoneLookup with an empty dictionary if the building guid changes
            if (lastTBDguid != new Guid(doc.Building.GUID)) {
                zoneLookup = null;
            }

            if (zoneLookup == null) {
                zoneLookup = new Dictionary<String, TBD.zone>();
                lastTBDguid = new Guid(doc.Building.GUID);

                int i = 0;
                TBD.zone thisZone;
                while((thisZone = doc.Building.GetZone(i++)) != null) { 
                    // Zone names must be unique within the building, because Dictionary.Add throws
                    // on a repeated key.
                    zoneLookup.Add(thisZone.name, thisZone);
                }
            }

            if (zoneLookup.ContainsKey(name)) {
                return zoneLookup[name];
            }

            throw new T3DMismatchException("Zone: " + name + " is not present in both the existing and proposed model");
        }

        /// <summary>
        /// Works like getZonePairsWindows but across all pairs and returns a list: existing windows
        /// go in by exact location, and a proposed window goes in only if no location collected so
        /// far, from earlier pairs or this pair's existing zone, lies within GeometryMargin.
        /// </summary>
        private static List<Window> getAllWindows(Dictionary<String, ZonePair> ZonePairs) {
            //Merging windows with same locations
            Dictionary<WindowLocation, Window> windows = new Dictionary<WindowLocation, Window>(); //unique only window dict
            //Get all down first
            foreach (ZonePair curZonePair in ZonePairs.Values) {
                if (curZonePair.ExistingZone != null) { 
                    foreach (Window curWindow in curZonePair.ExistingZone.Windows.Values) {
                        windows.Add(curWindow.Location, curWindow);
                    }
                }
                if (curZonePair.ProposedZone != null) {
                    foreach (Window curWindow in curZonePair.ProposedZone.Windows.Values) {
                        bool windowExists = false;
                        foreach (WindowLocation thisLocation in windows.Keys) { 
                            if (curWindow.Location.Equals(thisLocation, Window.GeometryMargin)) {
                                windowExists = true;
                            }
                        }
                        if (!windowExists) { 
                            windows.Add(curWindow.Location, curWindow);
                        }
                    }
                }
            }
            List<Window> allWindows = new List<Window>();
            allWindows.AddRange(windows.Values);
            return allWindows;
        }
        /// <summary>
        /// Passes each TAS message on as progress, with the message type as the text and its value
        /// as the percentage.
        /// </summary>
        private static void TasMessageRecievedEventHandler(EDSL.Controls.TasMessage M) {
            RaiseProgressUpdateEvent(M.MessageType.ToString(), M.Value.ToInt32(), Wz.ExtractStage.ExportTBD);
        }
    }

    /// <summary>
    /// Raised by getZoneByName when a zone name has no TBD zone; the protected constructor supports
    /// serialization under the [Serializable] attribute.
    /// </summary>
    [Serializable]
    internal class T3DMismatchException : Exception {
        public T3DMismatchException() {
        }

        public T3DMismatchException(string message) : base(message) {
        }

        public T3DMismatchException(string message, Exception innerException) : base(message, innerException) {
        }

        protected T3DMismatchException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) {
        }
    }
}
