/*
 * Writes daylight and sunlight results for pairs of existing and proposed zones into CSV files,
 * one public method per report (average daylight factor, daylight distribution, equivalent first
 * zone, permanent overshadowing, vertical sky component and annual probable sunlight hours). Each
 * method opens a csvFile, writes a header row, then appends cells with addValue and ends each row
 * with newRow, so the cells of every data row must follow the header order exactly. The methods
 * share only the static rounding precision and the progress event. Most methods pick a zone
 * through getNonNullZone, which prefers the existing zone. Windows are matched between existing
 * and proposed zones by location within a 0.01 tolerance. Per-zone errors are logged to MsgLog and
 * the loop moves on.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using DaylightAnalysis;
using DaylightAnalysis.Logging;

using DaylightAnalysisWizard.Exceptions;

namespace DaylightAnalysisWizard
{
    /// <summary>
    /// Stateless apart from the static rounding precision and the progress event subscribers, which
    /// every report method shares. A caller chooses which report to write by calling the matching
    /// Create method with the zone pairs and a target file path.
    /// </summary>
    public static class CSVFactory
    {
        // event
        public delegate void postProgressUpdateEventHandler(string message, int progress);

        /// <summary>
        /// Number of decimal places used by most Math.Round calls in the reports. Some columns
        /// hard-code 2 or 0 instead, so changing this field does not change every column.
        /// </summary>
        private static int roundingValueField = 2;
        /// <summary>
        /// Chooses how CreateEquivalentFirstZoneCSV computes its results. Geometric builds an
        /// EFZGrid turned to the facade with the most glazing. Simple compares lux fractions
        /// against a target taken from user settings and passes them to resEFZ.calcEFZ.
        /// </summary>
        public enum EFZCalculatioMethod{Simple, Geometric};

        // event callback
        public static event postProgressUpdateEventHandler postProgrssUpdateEvent;

        // methods
        public static void CreateAverageDaylightFactorCSV(Dictionary<string, ZonePair> ZonePairs, string outputFilePath)
        {
            // One row per zone pair with the existing and proposed average daylight factors. A
            // pair is left out entirely (no row, only a warning) when the preferred zone's
            // daylight factor is NaN. A pair whose processing throws still gets a row, possibly
            // only partly filled, because newRow runs after the catch.
            csvFile outFile = new csvFile(outputFilePath);
                      
            // print zone ref
            outFile.addValue("Building Ref");
            outFile.addValue("Floor Ref");
            outFile.addValue("Room Ref");
            outFile.addValue("Room Use");
            outFile.addValue("Room Area (m2)");
            outFile.addValue("Existing Daylight Factor");
            outFile.addValue("Proposed Daylight Factor");

            // new line
            outFile.newRow();

            // One-based count of pairs handled so far, used only for progress reporting.
            int x = 0;
            foreach (ZonePair curPair in ZonePairs.Values)
            {
                try
                {
                    x++;
                    // The event is invoked directly, so at least one subscriber must be attached.
                    // Here the call sits inside the try, so a failure is logged as an error for
                    // that pair. For example, pair 1 of 3 gives (int)(1/3*100) = 33.
                    postProgrssUpdateEvent("Creating Daylight Factor CSV", (int)(((double)x) / ((double)ZonePairs.Values.Count) * 100));

                    // Uses the existing zone when present, otherwise the proposed zone. Its
                    // building, floor, room, use and area fill the first five cells even when only
                    // the proposed zone exists.
                    Zone curZone = getNonNullZone(curPair);
                    // Only the preferred zone is tested for NaN. A NaN in the other zone is not
                    // caught here. It fails the greater-than test below and is written as "0".
                    if (Double.IsNaN(curZone.DaylightResults.DaylightFactorGrid.DaylightFactor))
                    {
                        MsgLog.getLog().addEntry(new Entry(Stage.Reporting, EntryType.Warning, "Unable to calculate a daylight factor (cannot create daylighting grid), will be omitted from the csv output.", curPair.Name));
                        // Skipping with continue also skips the newRow after the try, so an
                        // omitted pair leaves no blank line in the file.
                        continue;
                    }
                    else
                    {
                        // print zone name
                        outFile.addValue(curZone.BuildingName);
                        outFile.addValue(curZone.FloorName);
                        outFile.addValue(curZone.Name);
                        outFile.addValue(curZone.RoomUse);
                        // Area is rounded to roundingValueField decimals. With the default of 2,
                        // 12.3456 is written as "12.35".
                        outFile.addValue(Math.Round(curZone.FloorArea, roundingValueField).ToString());

                        // Values at or below 0.0005 are written as "0" instead of a rounded
                        // number. This includes negative values and NaN, because NaN compares
                        // false. A missing zone is written as "Not Calculated." so that the column
                        // count stays fixed.
                        if (curPair.ExistingZone != null && curPair.ExistingZone.DaylightResults.DaylightFactorGrid.DaylightFactor > 0.0005)
                        {
                            outFile.addValue(Math.Round(curPair.ExistingZone.DaylightResults.DaylightFactorGrid.DaylightFactor, roundingValueField).ToString());
                        }
                        else if (curPair.ExistingZone != null)
                        {
                            outFile.addValue("0");
                        }
                        else
                        {
                            outFile.addValue("Not Calculated.");
                        }


                        // Same three-way choice for the proposed zone: a rounded value above the
                        // threshold, "0" for a present zone at or below it, or "Not Calculated."
                        // when the zone is absent.
                        if (curPair.ProposedZone != null && curPair.ProposedZone.DaylightResults.DaylightFactorGrid.DaylightFactor > 0.0005)
                        {
                            outFile.addValue(Math.Round(curPair.ProposedZone.DaylightResults.DaylightFactorGrid.DaylightFactor, roundingValueField).ToString());
                        }
                        else if (curPair.ProposedZone != null)
                        {
                            outFile.addValue("0");
                        }
                        else
                        {
                            outFile.addValue("Not Calculated.");
                        }
                    }
                }
                catch (Exception)
                {
                    // The exception is swallowed after logging. Cells already appended for this
                    // pair stay in the row, which the following newRow then closes.
                    MsgLog.getLog().addEntry(new Entry(Stage.Reporting, EntryType.Error, "Error producing AverageDaylightFactor output", curPair.Name));
                }

                // new line
                outFile.newRow();
            }

            // Ends output for this report. Nothing is written to outFile after this call.
            outFile.close();
        }
      
        /// <summary>
        /// One row per zone pair with the room area, the lit area of the existing and proposed
        /// zones, and their ratio. Lit area is the fraction of the distribution grid with lux above
        /// 0, multiplied by a floor area. The header has eight columns, and every path through the
        /// try writes eight cells.
        /// </summary>
        public static void CreateDaylightDistributionCSV(Dictionary<string, ZonePair> ZonePairs, string outputFilePath)
        {
            csvFile outFile = new csvFile(outputFilePath);

            // print zone ref
            outFile.addValue("Building Ref");
            outFile.addValue("Floor Ref");
            outFile.addValue("Room Ref");
            outFile.addValue("Room Use");
            outFile.addValue("Room Area (m2)");
            outFile.addValue("Lit Area Existing (m2)");
            outFile.addValue("Lit Area Proposed (m2)");
            outFile.addValue("Pr/Ex");
            outFile.newRow();

            int x = 0;
            foreach (ZonePair curPair in ZonePairs.Values)
            {             
                try
                {
                    x++;
                    postProgrssUpdateEvent("Creating DD CSV", (int)(((double)x) / ((double)ZonePairs.Values.Count) * 100));

                        // Existing zone when present, otherwise proposed. This zone also supplies
                        // the floor area used for the proposed lit area below.
                        Zone curZone = getNonNullZone(curPair);

                        // declare new output nullable doubles
                        double? existArea = null;
                        // Nullable values record whether each side was computed. The ratio column
                        // depends on both having a value.
                        double? propArea = null;

                        // print zone name
                        outFile.addValue(curZone.BuildingName);
                        outFile.addValue(curZone.FloorName);
                        outFile.addValue(curZone.Name);
                        outFile.addValue(curZone.RoomUse);
                        outFile.addValue(Math.Round(curZone.FloorArea, roundingValueField).ToString());

                        if (curPair.ExistingZone != null)
                        {
                            // For example, a grid fraction of 0.5 in a 20 m² existing zone gives
                            // 10 m² of lit area.
                            existArea = curPair.ExistingZone.DaylightResults.DaylightDistributionGrid.calculateFractionLuxAbove(0) * curPair.ExistingZone.FloorArea;
                            outFile.addValue(Math.Round((double)existArea, roundingValueField).ToString());
                        }
                        else
                        {
                            outFile.addValue("Not Calculated.");
                        }

                        if (curPair.ProposedZone != null)
                        {
                            // Multiplies by curZone's floor area, which is the existing zone's
                            // area whenever an existing zone is present, not the proposed zone's
                            // own area.
                            propArea = curPair.ProposedZone.DaylightResults.DaylightDistributionGrid.calculateFractionLuxAbove(0) * curZone.FloorArea;
                            outFile.addValue(Math.Round((double)propArea, roundingValueField).ToString());
                        }
                        else
                        {
                            outFile.addValue("Not Calculated.");
                        }

                        // Pr/Ex ratio. For example, an existing lit area of 10 and a proposed lit
                        // area of 8 give 0.8. It is "Not Calculated." when either side is missing.
                        if (existArea.HasValue && propArea.HasValue)
                        {
                            // A zero existing lit area gives "N/A" instead of a division by zero.
                            if (existArea == 0)
                            {
                                outFile.addValue("N/A");
                            }
                            else
                            {
                                outFile.addValue(Math.Round((double)propArea / (double)existArea, roundingValueField).ToString());
                            }
                        }
                        else
                        {
                            outFile.addValue("Not Calculated.");
                        }
                }
                catch (Exception)
                {
                    MsgLog.getLog().addEntry(new Entry(Stage.Reporting, EntryType.Error, "Error producing DaylightDistribution output", curPair.Name));
                }

                // new line
                outFile.newRow();
            }

            outFile.close();
        }

        /// <summary>
        /// One row per zone pair with loss areas and a net equivalent-first-zone value. The method
        /// argument chooses between two different computations. Both write the same 15-column
        /// header. In the geometric branch, a pair skipped by a continue gets no row at all. In
        /// either branch, a pair whose processing throws still gets a possibly partial row. A
        /// method value that is neither enum member produces a file with only the header.
        /// </summary>
        public static void CreateEquivalentFirstZoneCSV(Dictionary<string, ZonePair> ZonePairs, string outputFilePath, EFZCalculatioMethod method)
        {
           // output stream
            csvFile outFile = new csvFile(outputFilePath);

            outFile.addValue("Building Ref");
            outFile.addValue("Floor Ref");
            outFile.addValue("Room Ref");
            outFile.addValue("Room Use");
            outFile.addValue("Room Area");
            outFile.addValue("Lit Area ex");
            outFile.addValue("Lit Area pr");
            outFile.addValue("Existing %");
            outFile.addValue("Proposed %");
            outFile.addValue("Total Loss (m2)");
            outFile.addValue("Front Loss (m2)");
            outFile.addValue("First Loss (m2)");
            outFile.addValue("Second Loss (m2)");
            outFile.addValue("Makeweight Loss (m2)");
            outFile.addValue("EFZ (m2)");
            outFile.newRow();

            int x = 0;
            // Geometric method: each present zone gets an EFZGrid turned by an angle derived from
            // its most glazed orientation. Losses are four band shares of a quarter of the floor
            // area.
            if (method == EFZCalculatioMethod.Geometric)
            {
                foreach (ZonePair curPair in ZonePairs.Values)
                {
                    x++;
                    postProgrssUpdateEvent("Creating EFZ CSV", (int)(((double)x) / ((double)ZonePairs.Values.Count) * 100));

                    try
                    {
                        // extract name depending on if existing or proposed present
                        Zone curZone = getNonNullZone(curPair);
                        // Only the preferred zone's window count is checked. A pair skipped here
                        // gets a warning and no row.
                        if(curZone.Windows.Count == 0)
                        {
                            MsgLog.getLog().addEntry(new Entry(Stage.Reporting, EntryType.Warning, "Zone has no vertical windows, so no EFZ result can be calculated.", curZone.Name));
                            continue;
                        }
                        // Applies only when both zones exist and neither has a transparent window.
                        // The non-short-circuit & means both dictionaries are scanned.
                        if (curPair.ExistingZone != null && curPair.ProposedZone != null && !checkForATransparentWindow(curPair.ExistingZone.Windows) & !checkForATransparentWindow(curPair.ProposedZone.Windows))
                        {
                            MsgLog.getLog().addEntry(new Entry(Stage.Reporting, EntryType.Warning, "Zone has no vertical windows, so no EFZ result can be calculated.", curPair.ExistingZone.Name));
                            continue;
                        }

                        // Ensures the multiple-facade warning is logged at most once per pair,
                        // even when both zones are lit from more than one facade.
                        bool displayedMultWindowWarning = false;
                        if (curPair.ExistingZone != null && curPair.ExistingZone.litFromSingleFascade != true)
                        {
                            MsgLog.getLog().addEntry(new Entry(Stage.Reporting, EntryType.Warning, "Zone has multiple facades with windows, the EFZ calculation assumes only one facade having a window.", curPair.ExistingZone.Name));
                            displayedMultWindowWarning = true;
                        }
                        if (curPair.ProposedZone != null && curPair.ProposedZone.litFromSingleFascade != true && (!displayedMultWindowWarning))
                        {
                            MsgLog.getLog().addEntry(new Entry(Stage.Reporting, EntryType.Warning, "Zone has multiple facades with windows, the EFZ calculation assumes only one facade having a window.", curPair.ProposedZone.Name));

                        }

                        // Logs one rooflight warning per pair and stops scanning at the first
                        // rooflight found. The calculation still proceeds.
                        foreach (Window curWindow in curZone.Windows.Values)
                        {
                            // verify if we have rooflights
                            if (curWindow.isRooflight)
                            {
                                MsgLog.getLog().addEntry(new Entry(Stage.Reporting, EntryType.Warning, "Zone has rooflights for EFZ calculation - this is not advisable. Interpret results carefully.", curZone.Name));
                                break;
                            }
                        }

                        // Both grids start null and each stays null when its zone is absent. The
                        // eight loss values likewise stay null for a missing side, which drives
                        // the "Not Calculated." branches below.
                        EFZGrid egrid = null;
                        EFZGrid pgrid = null;

                        double? frontLossExist = null;
                        double? firstLossExist = null;
                        double? secondLossExist = null;
                        double? makeweightLossExist = null;

                        double? frontLossProp = null;
                        double? firstLossProp = null;
                        double? secondLossProp = null;
                        double? makeweightLossProp = null;

                        if (curPair.ExistingZone != null)
                        {
                            LuxGrid nonEFZOrientatedEFZ = curPair.ExistingZone.DaylightResults.EquivalentFirstZone;

                            // calculate alpha
                            double pi = Math.PI;
                            double degToRadFactor = Math.PI / 180;
                            // Returns the whole-degree bucket with the largest window area. It
                            // cannot be null here because the window check above ran on the
                            // preferred zone. The proposed block below repeats the same steps for
                            // the proposed zone.
                            double? orientationWithMostGlazingDegrees = getOrientationWithMostGlazing(curPair.ExistingZone);
                            double? orientationWithMostGlazingRads = degToRadFactor * orientationWithMostGlazingDegrees;
                            // Alpha is π minus the orientation in radians. For example, 90° gives
                            // π − π/2 = π/2, and 180° gives 0.
                            double? alpha = pi - orientationWithMostGlazingRads;

                            // The grid is built from the zone's EquivalentFirstZone lux grid, the
                            // angle, and that grid's external ground lux. The grid supplies the
                            // four band fractions read next.
                            egrid = new EFZGrid(nonEFZOrientatedEFZ, (double)alpha, curPair.ExistingZone.DaylightResults.EquivalentFirstZone.ExternalGroundLux);

                            // Each band loss is (1 − fraction) × floor area × 0.25. For example,
                            // with a 40 m² area and a front fraction of 0.6, the loss is 0.4 × 40
                            // × 0.25 = 4 m². The area is curZone's, which is the existing zone's
                            // when present.
                            frontLossExist = (1 - egrid.FrontLossFraction) * curZone.FloorArea * 0.25;
                            firstLossExist = (1 - egrid.FirstLossFraction) * curZone.FloorArea * 0.25;
                            secondLossExist = (1 - egrid.SecondLossFraction) * curZone.FloorArea * 0.25;
                            makeweightLossExist = (1 - egrid.MakeweightLossFraction) * curZone.FloorArea  * 0.25;
                        }

                        if (curPair.ProposedZone != null)
                        {
                            LuxGrid LuxGrid = curPair.ProposedZone.DaylightResults.EquivalentFirstZone;

                            // calculate alpha
                            double pi = Math.PI;
                            double degToRadFactor = Math.PI / 180;
                            double? orientationWithMostGlazingDegrees = getOrientationWithMostGlazing(curPair.ProposedZone);
                            double? orientationWithMostGlazingRads = degToRadFactor * orientationWithMostGlazingDegrees;
                            double? alpha = pi - orientationWithMostGlazingRads;

                            pgrid = new EFZGrid(LuxGrid, (double)alpha, curPair.ProposedZone.DaylightResults.EquivalentFirstZone.ExternalGroundLux);

                            // Proposed losses use the same formula and the same curZone floor
                            // area, so existing and proposed values share one area base.
                            frontLossProp = (1 - pgrid.FrontLossFraction) * curZone.FloorArea * 0.25;
                            firstLossProp = (1 - pgrid.FirstLossFraction) * curZone.FloorArea * 0.25;
                            secondLossProp = (1 - pgrid.SecondLossFraction) * curZone.FloorArea * 0.25;
                            makeweightLossProp = (1 - pgrid.MakeweightLossFraction) * curZone.FloorArea * 0.25;
                        }

                        // From here the row follows the 15-column header. Two cells come before
                        // the losses, then two percentages, then six difference cells.
                        outFile.addValue(curZone.BuildingName);
                        outFile.addValue(curZone.FloorName);
                        outFile.addValue(curZone.Name);
                        outFile.addValue(curZone.RoomUse);
                        outFile.addValue(Math.Round(curZone.FloorArea, roundingValueField).ToString());

                        // existing Calc
                        if (curPair.ExistingZone != null)
                        {
                            // In this branch the "Lit Area ex" and "Lit Area pr" columns carry the
                            // sum of the four band losses for each side, rounded.
                            outFile.addValue(Math.Round((double)(frontLossExist + secondLossExist + firstLossExist + makeweightLossExist), roundingValueField).ToString());
                        }
                        else
                        {
                            outFile.addValue("Not Calculated.");
                        }
                        if (curPair.ProposedZone != null)
                        {
                            outFile.addValue(Math.Round((double)(frontLossProp + secondLossProp + firstLossProp + makeweightLossProp), roundingValueField).ToString());
                            
                        }
                        else
                        {
                            outFile.addValue("Not Calculated.");
                        }

                        if (curPair.ExistingZone != null)
                        {
                            // The summed losses as a percentage of the zone's own floor area. For
                            // example, 10 m² of losses in a 40 m² zone gives 25.
                            outFile.addValue(Math.Round(((double)(frontLossExist + secondLossExist + firstLossExist + makeweightLossExist)) / curPair.ExistingZone.FloorArea * 100, roundingValueField).ToString());
                        }
                        else
                        {
                            outFile.addValue("Not calculated.");
                        }

                        if (curPair.ProposedZone != null)
                        {
                            outFile.addValue(Math.Round(((double)(frontLossProp + secondLossProp + firstLossProp + makeweightLossProp)) / curPair.ProposedZone.FloorArea * 100, roundingValueField).ToString());
                        }
                        else
                        {
                            outFile.addValue("Not Calculated.");
                        }

                        if (curPair.ProposedZone != null && curPair.ExistingZone != null)
                        {

                            // Each difference is existing loss minus proposed loss. The casts from
                            // double? are safe here because both zones exist, so all eight loss
                            // values were set.
                            double frontLossDiff = (double)(frontLossExist - frontLossProp);
                            double firstLossDiff = (double)(firstLossExist - firstLossProp);
                            double secondLossDiff = (double)(secondLossExist - secondLossProp);
                            double makeweightLossDiff = (double)(makeweightLossExist - makeweightLossProp);

                            // A weighted sum with weights 1.5, 1, 0.5 and 0.25 for the front,
                            // first, second and makeweight bands. For example, differences of 2,
                            // 1, 1 and 4 give 3 + 1 + 0.5 + 1 = 5.5.
                            double netEFZChange = (frontLossDiff * 1.5) + firstLossDiff + secondLossDiff * 0.5 + makeweightLossDiff * 0.25;

                            // The unweighted total of the four differences is rounded to a fixed 2
                            // places, while the next five cells use roundingValueField.
                            outFile.addValue(Math.Round((double)(frontLossDiff + firstLossDiff + secondLossDiff + makeweightLossDiff), 2).ToString());
                            outFile.addValue(Math.Round((double)frontLossDiff, roundingValueField).ToString());
                            outFile.addValue(Math.Round((double)firstLossDiff, roundingValueField).ToString());
                            outFile.addValue(Math.Round((double)secondLossDiff, roundingValueField).ToString());
                            outFile.addValue(Math.Round((double)makeweightLossDiff, roundingValueField).ToString());
                            outFile.addValue(Math.Round((double)netEFZChange, roundingValueField).ToString());
                          }
                        else
                        {
                            // Six placeholders fill the total, front, first, second, makeweight
                            // and EFZ columns, so the row keeps its 15 cells when either zone is
                            // missing.
                            outFile.addValue("Not Calculated.");

                            outFile.addValue("Not Calculated.");
                            outFile.addValue("Not Calculated.");
                            outFile.addValue("Not Calculated.");
                            outFile.addValue("Not Calculated.");
                            outFile.addValue("Not Calculated.");
                        }
                    }
                    catch (Exception)
                    {
                        MsgLog.getLog().addEntry(new Entry(Stage.Reporting, EntryType.Error, "Error producing EFZ output", curPair.Name));
                    }

                    // Reached after a catch as well, so a failed pair leaves a partial row. A
                    // continue above skips this call.
                    outFile.newRow();
                }
            }
            else if (method == EFZCalculatioMethod.Simple)
            {
                // Read once before the loop, so every pair in this run uses the same target
                // factor.
                double targetFactorOfExternalGroundLux = UserSettings.get().EquivalentFirstZone.SkyFactorTarget;

                foreach (ZonePair curPair in ZonePairs.Values)
                {
                    x++;
                    postProgrssUpdateEvent("Creating EFZ CSV", (int)(((double)x) / ((double)ZonePairs.Values.Count) * 100));
                    try
                    {
                        // The simple method needs both zones. The thrown KnownProblemException is
                        // caught below and its own message is logged.
                        if (curPair.ExistingZone == null || curPair.ProposedZone == null)
                        {
                            throw new KnownProblemException("Zone must be in both the existing & proposed t3d file for an EFZ calculation.");
                        }

                        // The target comes from the existing zone's external ground lux and is
                        // applied to both zones' grids. For example, 10000 lux × a factor of 0.02
                        // gives 200 lux.
                        double targetLux = curPair.ExistingZone.DaylightResults.EquivalentFirstZone.ExternalGroundLux * targetFactorOfExternalGroundLux;

                        // The fraction of grid points above the target, multiplied by the pair's
                        // floor area. For example, 0.3 × 50 m² gives 15 m².
                        double existingAreaEFZEquivalent = curPair.ExistingZone.DaylightResults.EquivalentFirstZone.calculateFractionLuxAbove(targetLux, true) * (double)curPair.FloorArea;
                        double proposedAreaEFZEquivalent = curPair.ProposedZone.DaylightResults.EquivalentFirstZone.calculateFractionLuxAbove(targetLux, true) * (double)curPair.FloorArea;

                        // These divide by each zone's own FloorArea, while the areas above were
                        // scaled by the pair's FloorArea.
                        double existingPercentage = (double)existingAreaEFZEquivalent / curPair.ExistingZone.FloorArea * 100;
                        double proposedPerecentage = (double)proposedAreaEFZEquivalent / curPair.ProposedZone.FloorArea * 100;

                        double frontLoss = 0, firstLoss = 0, secondLoss = 0, makeweightLoss = 0;
                        // calcEFZ returns the net value and fills the four band losses through out
                        // parameters. The total is their plain sum.
                        double NetEFZ = DaylightAnalysisResults.data.resEFZ.calcEFZ(curPair.FloorArea, existingAreaEFZEquivalent, proposedAreaEFZEquivalent, out frontLoss, out firstLoss, out secondLoss, out makeweightLoss);
                        double totalLoss = frontLoss + firstLoss + secondLoss + makeweightLoss;

                        outFile.addValue(curPair.ExistingZone.BuildingName);
                        outFile.addValue(curPair.ExistingZone.FloorName);
                        outFile.addValue(curPair.Name);
                        outFile.addValue(curPair.RoomUse);
                        // This branch rounds every numeric cell to a fixed 2 places rather than
                        // roundingValueField. Name and use come from the pair, while building and
                        // floor come from the existing zone.
                        outFile.addValue(Math.Round(curPair.ExistingZone.FloorArea, 2).ToString());
                        outFile.addValue(Math.Round(existingAreaEFZEquivalent, 2).ToString());
                        outFile.addValue(Math.Round(proposedAreaEFZEquivalent, 2).ToString());
                        outFile.addValue(Math.Round(existingPercentage, 2).ToString());
                        outFile.addValue(Math.Round(proposedPerecentage, 2).ToString());

                        outFile.addValue(Math.Round(totalLoss, 2).ToString());
                        outFile.addValue(Math.Round(frontLoss, 2).ToString());
                        outFile.addValue(Math.Round(firstLoss, 2).ToString());
                        outFile.addValue(Math.Round(secondLoss, 2).ToString());
                        outFile.addValue(Math.Round(makeweightLoss, 2).ToString());
                        outFile.addValue(Math.Round(NetEFZ, 2).ToString());
                    }
                    catch (Exception e)
                    {
                        // The full exception text goes to the console. The message log receives
                        // the KnownProblemException message when there is one, otherwise a generic
                        // text.
                        Console.WriteLine(e.ToString());
                        String strMsgToLog = null;
                        if (e is KnownProblemException)
                        {
                            strMsgToLog = e.Message.ToString();
                        }
                        else
                        {
                            strMsgToLog = "Error producing EFZ output";
                        }
                        MsgLog.getLog().addEntry(new Entry(Stage.Reporting, EntryType.Error, strMsgToLog, curPair.Name));
                    }

                    // Ends the row whether the pair succeeded or failed, so a pair missing either
                    // zone leaves an empty row.
                    outFile.newRow();
                }
            }
            // Closes the file for both branches, and also for a method value that matches neither
            // branch.
            outFile.close();
        }

        /// <summary>
        /// One row per zone pair with the area of points that get more than two hours of daylight,
        /// in each zone, as a share and as a ratio. Unlike the other reports there is no try/catch
        /// and no progress event, so an exception for one pair stops the whole method before close
        /// is reached.
        /// </summary>
        public static void CreatepermanentOvershadowingCSV(Dictionary<string, ZonePair> ZonePairs, string outputFilePath)
        {
            csvFile outFile = new csvFile(outputFilePath);

            // print zone ref
            outFile.addValue("Building Ref");
            outFile.addValue("Floor Ref");
            outFile.addValue("Amenity Ref");
            outFile.addValue("Amenity Area (m2)");
            outFile.addValue("Lit Area Existing (m2)");
            outFile.addValue("Lit Area Proposed (m2)");
            outFile.addValue("Existing %");
            outFile.addValue("Proposed %");
            outFile.addValue("Pr/Ex %");

            outFile.newRow();

            foreach (ZonePair curPair in ZonePairs.Values)
            {
                // Existing zone when present, otherwise proposed. It supplies the names and the
                // area in the first four cells.
                Zone curZone = getNonNullZone(curPair);

                double? percentExistPermSed = null;
                double? percentPropPermSed = null;

                double? existPermSedArea = null;
                double? propPermSedArea = null;

                if (curPair.ExistingZone != null)
                {
                    // The result is treated as a fraction: it is multiplied by the area for m²
                    // below and by 100 for the percent columns.
                    percentExistPermSed = curPair.ExistingZone.DaylightResults.getPercentofPointsWithMoreThan2HoursDaylight();
                }

                if (curPair.ProposedZone != null)
                {
                    percentPropPermSed = curPair.ProposedZone.DaylightResults.getPercentofPointsWithMoreThan2HoursDaylight();
                }

                if (curPair.ExistingZone != null)
                {
                    // For example, a fraction of 0.6 in a 50 m² zone gives 30 m². Each side uses
                    // its own zone's floor area.
                    existPermSedArea = (percentExistPermSed * (double)curPair.ExistingZone.FloorArea);
                }
                if (curPair.ProposedZone != null)
                {
                    propPermSedArea = percentPropPermSed * curPair.ProposedZone.FloorArea;
                }

                // print zone name
                outFile.addValue(curZone.BuildingName);
                outFile.addValue(curZone.FloorName);
                outFile.addValue(curZone.Name);
                outFile.addValue(Math.Round(curZone.FloorArea, roundingValueField).ToString());

                if (existPermSedArea.HasValue)
                {
                    outFile.addValue(Math.Round((double)existPermSedArea, roundingValueField).ToString());
                }
                else
                {
                    outFile.addValue("Not Calculated.");
                }

                if (propPermSedArea.HasValue)
                {
                    outFile.addValue(Math.Round((double)propPermSedArea, roundingValueField).ToString());
                }
                else
                {
                    outFile.addValue("Not Calculated.");
                }

                if (percentExistPermSed.HasValue)
                {
                    // Converts the fraction to a percentage. For example, 0.6 is written as 60.
                    outFile.addValue(Math.Round((double)percentExistPermSed *100, roundingValueField).ToString());
                }
                else
                {
                    outFile.addValue("Not Calculated.");
                }

                if (percentPropPermSed.HasValue)
                {
                    outFile.addValue(Math.Round((double)percentPropPermSed *100, roundingValueField).ToString());
                }
                else
                {
                    outFile.addValue("Not Calculated.");
                }

                // Proposed area over existing area, as a percentage. For example, 24 m² over 30 m²
                // gives 80. It is "N/A" when the existing area is 0, and "Not Calculated." when
                // either side is missing.
                if (propPermSedArea.HasValue && existPermSedArea.HasValue && existPermSedArea.Value != 0)
                {
                    outFile.addValue(Math.Round((double)propPermSedArea / (double)existPermSedArea * 100, roundingValueField).ToString());
                }
                else if (propPermSedArea.HasValue && existPermSedArea.HasValue && existPermSedArea.Value == 0)
                {
                    outFile.addValue("N/A");
                }
                else
                {
                    outFile.addValue("Not Calculated.");
                }
                // new line
                outFile.newRow();
            }

            outFile.close();
        }

        /// <summary>
        /// One row per distinct window across all pairs, with matching window references and
        /// vertical sky component values in the existing and proposed zones. Windows are matched
        /// purely by location within 0.01. The header has 13 columns: 4 come from the window's
        /// parent zone and 9 are written for each pair that holds a window at that location.
        /// </summary>
        public static void createVerticalSkyComponentCSV(Dictionary<String, ZonePair> ZonePairs, String outputFilePath)
        {
            csvFile outFile = new csvFile(outputFilePath);

            // wh & zone ref
            outFile.addValue("Building Ref");
            outFile.addValue("Floor Ref");
            outFile.addValue("Room Ref");
            outFile.addValue("Room Use");
            outFile.addValue("Window Ref Ex");
            outFile.addValue("Window Ref Pr");
            outFile.addValue("Window Area (m2)");

            // element and orientation
            outFile.addValue("Element Name");
            outFile.addValue("Orientation");


            outFile.addValue("VSC Existing (%)");
            outFile.addValue("VSC Proposed (%)");
            outFile.addValue("Proposed/Existing");
            outFile.newRow();


            // The union of existing and proposed windows, with a proposed window dropped when an
            // existing one lies within 0.01 of it. As a result, curWindow is the existing window
            // whenever both exist.
            List<Window> allWindows = getAllWindows(ZonePairs);

            int x = 0;
            // run through all windows in all zones 
            foreach (Window curWindow in allWindows)
            {
                x++;
                postProgrssUpdateEvent("Creating VSC CSV", (int)(((double)x) / ((double)allWindows.Count) * 100));
                // A window with no VSC result gets no row at all.
                if (curWindow.VSC != null)
                {
                    // print win ref
                    outFile.addValue(curWindow.ParentZone.BuildingName);
                    outFile.addValue(curWindow.ParentZone.FloorName);
                    outFile.addValue(curWindow.ParentZone.Name);
                    outFile.addValue(curWindow.ParentZone.RoomUse);

                    // Every pair is scanned for each window. Each pair that holds a matching
                    // window appends its 9 cells to this same row, so a location matched by more
                    // than one pair makes the row longer than the header.
                    foreach (ZonePair pair in ZonePairs.Values)
                    {
                        // A pair qualifies when either of its zones has a window within 0.01 of
                        // curWindow's location.
                        if ((pair.ExistingZone != null && pair.ExistingZone.getWindowViaCoordinates(curWindow.Location,0.01) != null) || (pair.ProposedZone != null && pair.ProposedZone.getWindowViaCoordinates(curWindow.Location,0.01) != null))
                        {

                            if (pair.ExistingZone != null)
                            {
                                // getWindowViaCoordinates is called again for each cell that needs
                                // the window, with the same location and tolerance each time.
                                if (pair.ExistingZone.getWindowViaCoordinates(curWindow.Location, 0.01) != null)
                                {
                                    outFile.addValue(pair.ExistingZone.getWindowViaCoordinates(curWindow.Location, 0.01).WindowReference);
                                }
                                else
                                {
                                    outFile.addValue("Window missing!");
                                    // The pair matched through its proposed zone only, so the
                                    // existing window is missing. "Window missing!" keeps the cell
                                    // count intact.
                                    MsgLog.getLog().addEntry(new Entry(Stage.Reporting, EntryType.Warning, "A window is present in the proposed but not the existing.", curWindow.ParentZone.Name));
                                }
                            }
                            else
                            {
                                // A dash marks a zone absent from the pair, as opposed to a window
                                // absent from a present zone.
                                outFile.addValue("-");
                            }

                            if (pair.ProposedZone != null)
                            {
                                if (pair.ProposedZone.getWindowViaCoordinates(curWindow.Location,0.01) != null)
                                {
                                    outFile.addValue(pair.ProposedZone.getWindowViaCoordinates(curWindow.Location, 0.01).WindowReference);
                                }
                                else
                                {
                                    outFile.addValue("Window missing!");
                                    MsgLog.getLog().addEntry(new Entry(Stage.Reporting, EntryType.Warning, "A window is present in the existing but not the proposed.", curWindow.ParentZone.Name));
                                }
                            }
                            else
                            {
                                outFile.addValue("-");
                            }


                            // print area
                            outFile.addValue(Math.Round(curWindow.Area, roundingValueField).ToString());

                            // element name and vsc
                            outFile.addValue(curWindow.ElementName);
                       
                            // Orientation is written in whole degrees. For example, 137.6 becomes
                            // "138".
                            outFile.addValue(Math.Round(curWindow.Orientation,0).ToString());

                            if (pair.ExistingZone != null)
                            {

                                if (pair.ExistingZone.getWindowViaCoordinates(curWindow.Location,0.01) != null)
                                {
                                    // VSC is read through .Value from the window found in the
                                    // existing zone, not from curWindow.
                                    outFile.addValue(Math.Round(pair.ExistingZone.getWindowViaCoordinates(curWindow.Location, 0.01).VSC.Value, roundingValueField).ToString());
                                }
                                else
                                {
                                    outFile.addValue("Window missing!");
                                }
                                
                            }
                            else
                            {
                                outFile.addValue("Not Calculated.");
                            }


                            if (pair.ProposedZone != null)
                            {
                                if (pair.ProposedZone.getWindowViaCoordinates(curWindow.Location, 0.01) != null)
                                {
                                    outFile.addValue(Math.Round(pair.ProposedZone.getWindowViaCoordinates(curWindow.Location, 0.01).VSC.Value, roundingValueField).ToString());
                                }
                                else
                                {
                                    outFile.addValue("Window missing!");
                                }
                            }
                            else
                            {
                                outFile.addValue("Not Calculated.");
                            }

                            // The ratio needs matching windows in both zones. Otherwise it is "Not
                            // Calculated.".
                            if (pair.ExistingZone != null && pair.ExistingZone.getWindowViaCoordinates(curWindow.Location,0.01) != null && pair.ProposedZone != null && pair.ProposedZone.getWindowViaCoordinates(curWindow.Location,0.01) != null)
                            {
                                // The denominator is curWindow's VSC. Because the union prefers
                                // existing windows, curWindow is the existing window in this case.
                                // For example, 20 over 25 gives 0.8.
                                outFile.addValue(Math.Round(pair.ProposedZone.getWindowViaCoordinates(curWindow.Location, 0.01).VSC.Value / curWindow.VSC.Value, roundingValueField).ToString());
                            }
                            else
                            {
                                outFile.addValue("Not Calculated.");
                            }
                        }
                    }
                        // new line
                    outFile.newRow();
                }
            }
            // Ends output for this report. Nothing is written to outFile after this call.
            outFile.close();
        }

        /// <summary>
        /// For each zone pair, writes one row per distinct window with its annual and winter
        /// sunny-hour percentages, then a summary row for the whole room. The room figures count
        /// the hours in which at least one window of that zone had sun, so overlapping hours are
        /// counted once. Both row kinds have 18 cells to match the header.
        /// </summary>
        public static void createAnnualProbableSunlightHoursCSV(Dictionary<String, ZonePair> ZonePairs, String outputFilePath)
        {
            csvFile outFile = new csvFile(outputFilePath);

            outFile.addValue("Building Ref");
            outFile.addValue("Floor Ref");
            outFile.addValue("Room Ref");
            outFile.addValue("Room Use");
            outFile.addValue("Element name");
            outFile.addValue("Window Ref Ex");
            outFile.addValue("Window Ref Pr");
            outFile.addValue("Annual Ex (%)");
            outFile.addValue("Annual Pr (%)");
            outFile.addValue("Pr/Ex");
            outFile.addValue("Winter Ex (%)");
            outFile.addValue("Winter Pr (%)");
            outFile.addValue("Winter Pr/Ex");

            outFile.addValue("Total Potential Annual Sunny Hours");
            outFile.addValue("Room Annual Ex (%)");
            outFile.addValue("Room Annual Pr (%)");
            outFile.addValue("Room Winter Ex (%)");
            outFile.addValue("Room Winter Pr (%)");
            outFile.newRow();

            // Captured from the first window row written in the whole run and never reset between
            // pairs. Every room summary divides by this one value.
            int potentialAnnualSunnyHours = -1;

            int progress = 0;
            foreach (ZonePair curZonePair in ZonePairs.Values)
            {
                progress++;
                postProgrssUpdateEvent("Creating APSH CSV", (int)(((double)progress) / ((double)ZonePairs.Values.Count) * 100));
                int resultsSummationExisting = 0;
                int resultsSummationProposed = 0;

                int resultsSummationWinterExisting = 0;
                int resultsSummationWinterProposed = 0;

                // Windows of this pair only, deduplicated by location within 0.01 with existing
                // windows preferred.
                foreach (Window curWindow in getZonePairsWindows(curZonePair).Values)
                {
                    try
                    {
                        Window exWin = null;
                        Window prWin = null;

                        if (curZonePair.ExistingZone != null)
                        {
                            exWin = curZonePair.ExistingZone.getWindowViaCoordinates(curWindow.Location, 0.01);
                        }

                        if (curZonePair.ProposedZone != null)
                        {
                            prWin = curZonePair.ProposedZone.getWindowViaCoordinates(curWindow.Location, 0.01);
                        }

                        // The existing window when found, otherwise the proposed one. It supplies
                        // the floor, room and element names and the potential hours.
                        Window winToBeUsed = null;

                        if (exWin != null)
                        {
                            winToBeUsed = exWin;
                        }
                        else
                        {
                            winToBeUsed = prWin;
                        }

                       // A window is skipped when neither the existing nor the proposed window has
                       // an annual count. If both exist and only one has no count, the .Value reads
                       // below throw, and the catch logs an error for this window.
                       if ((exWin == null || exWin.APSH.AnnualSunnyHoursCount == null) && (prWin == null || prWin.APSH.AnnualSunnyHoursCount == null))
                        {
                            continue;
                        }
                       if (exWin != null)
                       {
                           resultsSummationExisting += exWin.APSH.AnnualSunnyHoursCount.Value;
                           resultsSummationWinterExisting += exWin.APSH.WinterSunnyHoursCount.Value;
                       }

                        if (prWin != null)
                        {
                            resultsSummationProposed += prWin.APSH.AnnualSunnyHoursCount.Value;
                            resultsSummationWinterProposed += prWin.APSH.WinterSunnyHoursCount.Value;
                        }

                        // Building and use come from the pair, while floor and room names come
                        // from whichever window was chosen.
                        outFile.addValue(curZonePair.BuildingRef);
                        outFile.addValue(winToBeUsed.ParentZone.FloorName);
                        outFile.addValue(winToBeUsed.ParentZone.Name);
                        outFile.addValue(curZonePair.RoomUse);
                        outFile.addValue(winToBeUsed.ElementName);

                        // window refs
                        if (exWin != null)
                        {
                            outFile.addValue(exWin.WindowReference);
                        }
                        else
                        {
                            outFile.addValue("-");
                        }
                        if (prWin != null)
                        {
                            outFile.addValue(prWin.WindowReference);
                        }
                        else
                        {
                            outFile.addValue("-");
                        }

                        double percentAnnSunnyPermEx = 0;
                        double percentAnnSunnyPermPr = 0;

                        if (exWin != null)
                        {
                            // Rounded to whole percent. For example, 300 sunny hours out of 1500
                            // potential gives 20. Each side uses its own window's potential.
                            percentAnnSunnyPermEx = Math.Round((100.0 * exWin.APSH.AnnualSunnyHoursCount.Value) / (double)exWin.APSH.TotalPotentialSunnyHours, 0);
                        }

                        if (prWin != null)
                        {
                            percentAnnSunnyPermPr = Math.Round((100.0 * prWin.APSH.AnnualSunnyHoursCount.Value) / (double)prWin.APSH.TotalPotentialSunnyHours, 0);
                        }

                        // Only the first written window sets this value. Later windows with
                        // different potentials do not change it.
                        if (potentialAnnualSunnyHours == -1)
                        {
                            potentialAnnualSunnyHours = winToBeUsed.APSH.TotalPotentialSunnyHours;
                        }


                        if (exWin != null)
                        {
                            outFile.addValue(percentAnnSunnyPermEx.ToString());
                        }
                        else
                        {
                            outFile.addValue("Not Calculated.");
                        }
                        if (prWin != null)
                        {
                            outFile.addValue(percentAnnSunnyPermPr.ToString());
                        }
                        else
                        {
                            outFile.addValue("Not Calculated.");
                        }

                        if (prWin != null && exWin != null)
                        {
                            // Ratio of the raw proposed and existing annual hour counts, not of
                            // the rounded percentages. "N/A" when the existing count is 0.
                            if (exWin.APSH.AnnualSunnyHoursCount != 0)
                            {
                                outFile.addValue(Math.Round((double)prWin.APSH.AnnualSunnyHoursCount / (double)exWin.APSH.AnnualSunnyHoursCount, roundingValueField).ToString());
                            }
                            else if (prWin != null && exWin != null && exWin.APSH.AnnualSunnyHoursCount == 0)
                            {
                                outFile.addValue("N/A");
                            }
                            else
                            {
                                outFile.addValue("Not Calculated.");
                            }
                        }
                        else
                        {
                            outFile.addValue("Not Calculated.");

                        }


                        double percentWinterSunnyPermEx = 0;
                        double percentWinterSunnyPermPr = 0;

                        if (exWin != null)
                        {
                            percentWinterSunnyPermEx = Math.Round((100.0 * exWin.APSH.WinterSunnyHoursCount.Value) / (double)exWin.APSH.TotalPotentialSunnyHours, 0);
                        }

                        if (prWin != null)
                        {
                            percentWinterSunnyPermPr = Math.Round((100.0 * prWin.APSH.WinterSunnyHoursCount.Value) / (double)prWin.APSH.TotalPotentialSunnyHours, 0);
                        }

                        if (exWin != null)
                        {
                            outFile.addValue(percentWinterSunnyPermEx.ToString());
                        }
                        else
                        {
                            outFile.addValue("Not Calculated.");
                        }
                        if (prWin != null)
                        {
                            outFile.addValue(percentWinterSunnyPermPr.ToString());
                        }
                        else
                        {
                            outFile.addValue("Not Calculated.");
                        }

                        if (prWin != null && exWin != null)
                        {
                            // The winter ratio follows the same rule as the annual one, using the
                            // winter counts. Winter percentages above also divide by the annual
                            // potential.
                            if (exWin.APSH.WinterSunnyHoursCount.Value != 0)
                            {
                                outFile.addValue(Math.Round((double)prWin.APSH.WinterSunnyHoursCount / (double)exWin.APSH.WinterSunnyHoursCount, roundingValueField).ToString());
                            }
                            else if (prWin != null && exWin != null && exWin.APSH.WinterSunnyHoursCount.Value == 0)
                            {
                                outFile.addValue("N/A");
                            }
                            else
                            {
                                outFile.addValue("Not Calculated.");
                            }
                        }
                        else
                        {
                            outFile.addValue("Not Calculated.");
                        }



                        // The total potential sunny hours column, then four dashes under the room
                        // columns, which only the summary row fills.
                        outFile.addValue(winToBeUsed.APSH.TotalPotentialSunnyHours.ToString());
                        outFile.addValue("-");
                        outFile.addValue("-");
                        outFile.addValue("-");
                        outFile.addValue("-");
                    }
                    catch (Exception)
                    {
                        MsgLog.getLog().addEntry(new Entry(Stage.Reporting, EntryType.Error, "Error producing APSH output", curZonePair.Name));
                    }

                    // new line
                    outFile.newRow();
                }

                // do results section
                outFile.addValue("-");
                // The summary row begins with thirteen dash cells, one under each per-window
                // column up to Winter Pr/Ex, this one among them.
                outFile.addValue("-");
                outFile.addValue("-");
                outFile.addValue("-");
                outFile.addValue("-");
                outFile.addValue("-");
                outFile.addValue("-");
                outFile.addValue("-");
                outFile.addValue("-");
                outFile.addValue("-");
                outFile.addValue("-");
                outFile.addValue("-");
                outFile.addValue("-");

                int resultsAnnualTotalHoursExisting = 0;
                int resultsAnnualTotalHoursProposed = 0;
                int resultsWinterTotalHoursExisting = 0;
                int resultsWinterTotalHoursProposed = 0;

                // Only the day-of-year of these two values is used, to find the hour indices that
                // bound the winter range.
                DateTime endDate = new DateTime(2007, 09, 21);
                DateTime startDate = new DateTime(2007, 3, 21);

                // Hour indices 1 to 8760 are passed to getHour. For each hour, flags record
                // whether any window on each side had sun.
                for (int hour_loop = 1; hour_loop <= 8760; hour_loop++)
                {
                    // declare looping variables
                    bool hadSunnyHourExAnnual = false;
                    bool hadSunnyHourPrAnnual = false;

                    bool hadSunnyHourExW = false;
                    bool hadSunnyHourPrW = false;

                    // cycle through all wins
                    foreach (Window curWindow in getZonePairsWindows(curZonePair).Values)
                    {
                        Window exWin = null;
                        Window prWin = null;
                        if (curZonePair.ExistingZone != null)
                        {
                            exWin = curZonePair.ExistingZone.getWindowViaCoordinates(curWindow.Location, 0.01);
                        }

                        if (curZonePair.ProposedZone != null)
                        {
                            prWin = curZonePair.ProposedZone.getWindowViaCoordinates(curWindow.Location, 0.01);
                        }

                        // check ex win
                        if (exWin != null && exWin.APSH.getHour(hour_loop) == true)
                        {
                            hadSunnyHourExAnnual = true;
                        }

                        // check pr win
                        if (prWin != null && prWin.APSH.getHour(hour_loop) == true)
                        {
                            hadSunnyHourPrAnnual = true;
                        }

                        // An hour counts as winter when it is at or after the first hour of the
                        // end day, or before the first hour of the start day, so the winter range
                        // wraps around the end of the year. For example, a day-of-year of 80 gives
                        // the boundary (80 − 1) × 24 = 1896.
                        if (hour_loop >= (24 * (endDate.DayOfYear - 1)) || hour_loop < (24 * (startDate.DayOfYear - 1)))
                        {
                            // check ex win
                            if (exWin != null && exWin.APSH.getHour(hour_loop) == true)
                            {
                                hadSunnyHourExW = true;
                            }

                            // check pr win
                            if (prWin != null && prWin.APSH.getHour(hour_loop) == true)
                            {
                                hadSunnyHourPrW = true;
                            }
                        }
                    }

                    // Each hour adds at most 1 per counter, however many windows had sun at that
                    // hour.
                    if (hadSunnyHourExAnnual == true)
                    {
                        resultsAnnualTotalHoursExisting++;
                    }

                    if (hadSunnyHourPrAnnual == true)
                    {
                        resultsAnnualTotalHoursProposed++;
                    }

                    if (hadSunnyHourExW == true)
                    {
                        resultsWinterTotalHoursExisting++;
                    }

                    if (hadSunnyHourPrW == true)
                    {
                        resultsWinterTotalHoursProposed++;
                    }

                } // for each hour
                // A dash under the total potential column, then the four room percentages.
                outFile.addValue("-");
                // For example, 900 distinct sunny hours with a captured potential of 1500 gives
                // 60.
                outFile.addValue(Math.Round((100.0 * resultsAnnualTotalHoursExisting) / (double)potentialAnnualSunnyHours, 0).ToString());
                outFile.addValue(Math.Round((100.0 * resultsAnnualTotalHoursProposed) / (double)potentialAnnualSunnyHours, 0).ToString());
                // Winter room figures also divide by the annual potential, matching the per-window
                // winter percentages.
                outFile.addValue(Math.Round((100.0 * resultsWinterTotalHoursExisting) / (double)potentialAnnualSunnyHours, 0).ToString());
                outFile.addValue(Math.Round((100.0 * resultsWinterTotalHoursProposed) / (double)potentialAnnualSunnyHours, 0).ToString());
                outFile.newRow();

            }

            outFile.close();
        }

        /// <summary>
        /// Builds the window list for the VSC report: every existing window keyed by its location,
        /// plus each proposed window that has no already-added location within 0.01. The result
        /// follows the dictionary's enumeration order.
        /// </summary>
        private static List<Window> getAllWindows(Dictionary<string, ZonePair> ZonePairs)
        {
            // windows (warning these will overlap)
            Dictionary<WindowLocation, Window> existWindows = new Dictionary<WindowLocation, Window>();

            foreach (ZonePair curPair in ZonePairs.Values)
            {
                if (curPair.ExistingZone != null)
                {
                    foreach (Window curWindow in curPair.ExistingZone.Windows.Values)
                    {
                        // Existing windows are added with no tolerance check, so they always take
                        // precedence over a proposed window at nearly the same place.
                        existWindows.Add(curWindow.Location, curWindow);
                    }
                }
                if (curPair.ProposedZone != null)
                {
                    foreach (Window curWindow in curPair.ProposedZone.Windows.Values)
                    {
                        bool windowAlreadyLoggedInList = false;
                        // A linear scan over all keys so far using the tolerant two-argument
                        // Equals, because the dictionary lookup itself cannot match within a
                        // tolerance.
                        foreach (WindowLocation existingWindow in existWindows.Keys)
                        {
                            if (curWindow.Location.Equals(existingWindow, 0.01))
                            {
                                windowAlreadyLoggedInList = true;
                            }
                        }
                        if (windowAlreadyLoggedInList == false)
                        {
                            existWindows.Add(curWindow.Location, curWindow);
                        }
                    }
                }

            }

            // Copies the dictionary values into a list so the caller can use Count and iterate
            // over them.
            List<Window> winList = new List<Window>();
            winList.AddRange(existWindows.Values);

            return winList;
        }

        /// <summary>
        /// Returns true at the first transparent window, and false for an empty dictionary.
        /// </summary>
        private static bool checkForATransparentWindow(Dictionary<String, Window> windowDict)
        {
            foreach (KeyValuePair<String, Window> keyVal in windowDict)
            {
                if (keyVal.Value.IsTransparent)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Prefers the existing zone and falls back to the proposed one. It returns null when both
        /// are null, in which case the callers' first property access throws.
        /// </summary>
        private static Zone getNonNullZone(ZonePair curPair)
        {
            Zone curZone = null;

            if (curPair.ExistingZone != null)
            {
                curZone = curPair.ExistingZone;
            }
            else
            {
                curZone = curPair.ProposedZone;
            }
            return curZone;
        }

        /// <summary>
        /// Same merge as getAllWindows, limited to one pair: existing windows first, then proposed
        /// windows with no added location within 0.01. Keys are window locations.
        /// </summary>
        private static Dictionary<WindowLocation, Window> getZonePairsWindows(ZonePair curZonePair)
        {
            Dictionary<WindowLocation, Window> zoneWindows = new Dictionary<WindowLocation, Window>();

            if (curZonePair.ExistingZone != null)
            {
                // run through windows
                foreach (KeyValuePair<String, Window> curWindowKeyValuePair in curZonePair.ExistingZone.Windows)
                {
                    zoneWindows.Add(curWindowKeyValuePair.Value.Location, curWindowKeyValuePair.Value);
                }
            }

            if (curZonePair.ProposedZone != null)
            {
                // run through windows
                foreach (KeyValuePair<String, Window> curWindowKeyValuePair in curZonePair.ProposedZone.Windows)
                {
                    bool windowAlreadyLoggedInList = false;
                    foreach (WindowLocation existingLocation in zoneWindows.Keys)
                    {
                        if (curWindowKeyValuePair.Value.Location.Equals(existingLocation, 0.01))
                        {
                            windowAlreadyLoggedInList = true;
                        }
                    }
                    if (windowAlreadyLoggedInList == false)
                    {
                        zoneWindows.Add(curWindowKeyValuePair.Value.Location, curWindowKeyValuePair.Value);
                    }
                }
            }
            return zoneWindows;
        }

        // get the orientation with the most glazing
        public static double? getOrientationWithMostGlazing(Zone zone)
        {
            // define variables
            double[] windowOrientCols = new double[360];


            // Returns null for a zone with no windows. Otherwise it returns the whole-degree
            // bucket, 0 to 359, that holds the largest total window area.
            if (zone.Windows.Count == 0)
            {
                return null;
            }

            // popualte all containers
            foreach (Window curWindow in zone.Windows.Values)
            {
                // Orientation is rounded to a whole degree, then wrapped with % 360. For example,
                // 359.6 rounds to 360 and lands in bucket 0, next to windows facing 0.
                windowOrientCols[(int)Math.Round(curWindow.Orientation, 0) % 360] += curWindow.Area;
            }

            // Starting from MinValue guarantees that bucket 0 is chosen even when every area is
            // zero. The strict > keeps the lowest bucket when two buckets tie.
            double maxArea = Double.MinValue;
            int orientOfMax = 0;

            for (int x = 0; x < 360; x++)
            {
                if (windowOrientCols[x] > maxArea)
                {
                    maxArea = windowOrientCols[x];
                    orientOfMax = x;
                }
            }
            
            // The bucket index is returned as degrees. The geometric EFZ path converts it to
            // radians to build alpha.
            return (double)orientOfMax;
        }
    } // class CSVFactory
}
