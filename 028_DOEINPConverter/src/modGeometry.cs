/*
 * Turns the parsed building model held in PM.INP into finished 3D geometry. ProcessGeomInputData
 * runs a fixed sequence of passes over the shared Surfaces, Windows, Spaces, Floors, Polygons,
 * Layers and Constructions lists and reports progress after each one. The early passes resolve
 * names to indices and work out areas and altitudes. The middle passes turn widths, heights,
 * azimuths and polygons into vertex lists and, when autofit is on, reshape floors and roofs to
 * fill the outline made by chaining the walls' bottom edges. The last passes create
 * floor-multiplier copies of spaces and then of surfaces and windows. Many passes append to or
 * delete from these lists, so the order of calls matters.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using DOE_INP_Converter.Classes;
using DOE_INP_Converter.Properties;

namespace DOE_INP_Converter
{
    /// <summary>
    /// The class has no fields. Every method reads and writes the model through the
    /// clsProjectManager it is given.
    /// </summary>
    internal static class modGeometry
    {
        //--CALCS-COMPLETE-----GEOMETRY----------------

        public static void ProcessGeomInputData(clsProjectManager PM)
        {
            // Each pass adds mystep to myProg and reports it. The branches that skip work still
            // add the same number of steps (3 for the autofit block, 2 and 2 for the later
            // blocks), so every path reports the same total.
            int numLines = 33;
            float mystep = 50 / numLines;
            float myProg = 0;

            // LinkSpaceIndex must be resolved first, because the link, merge and multiplier passes
            // below compare surfaces by it.
            LinksNamesToIndices(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            modPolygon.SpacePolygonNamesToIndices(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            modPolygon.FloorPolygonNamesToIndices(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);

            modPolygon.SurfacesFindPolygonIndices(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            modPolygon.WidthsAzimuthsForPolygons(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            modPolygon.PlanAreaForPolygons(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            modPolygon.SpaceBaseAzimuths(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            modPolygon.SurfaceGeomFromPolygons(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            modPolygon.SpaceAreaVolsFromPolygon(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);

            // Areas are filled in and window areas are subtracted from their parent surfaces
            // before RemoveDuplicateSurfaces compares surfaces by exact Area.
            CalculateSurfaceAreas(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            CalculateWindowAreas(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            RemoveWindowsFromSurfaceAreas(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            // TasAltitude is set here, before CalculateSurfaceCoordinates, because the Z of every
            // generated vertex is derived from it.
            CalculateSurfaceTasAltitudes(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            RemoveDuplicateSurfaces(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);

            // This pass shifts space XCoord/YCoord in place, so it has to run before the surface
            // and window coordinates that start from those values.
            AdjustSpacesForFloorXY(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);

            // Layer, construction and coplanar merging only happen in autofit mode.
            // MergeCoplanarFloorsRoofs works on areas, so it runs before any vertices exist.
            if (PM.INP.Autofit)
            {
                modConstructions.ResolveRedundantLayers(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
                modConstructions.ResolveRedundantConstructions(PM); modMisc.ProgSetProgress(myProg, true);
                myProg += mystep;
                MergeCoplanarFloorsRoofs(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            }
            else
            {
                myProg += 3 * mystep; modMisc.ProgSetProgress(myProg, true);
            }

            // Window corners are built from the parent surface's placement, and the
            // floor-multiplier fixes read areas and volumes, so these three passes follow the
            // merges.
            CalculateSurfaceCoordinates(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            CalculateWindowCoordinates(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            ResolveFloorMultIssues(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);

            // Dummy floors are only added for Tas3D output in autofit mode. DeleteVerySmallFloors
            // then removes tiny floors that have no vertices.
            if (PM.DoTas3D && PM.INP.Autofit)
            {
                CreateDummyFloorsForSpaces(PM);
                DeleteVerySmallFloors(PM);
            }

            myProg += 2 * mystep; modMisc.ProgSetProgress(myProg, true);

            // Both autofit fixes need the vertex lists written by CalculateSurfaceCoordinates,
            // because they rebuild outlines from wall edges.
            if (PM.INP.Autofit)
            {
                ResolveUndefinedLinkFloors(PM);
                AdjustFloorsRoofsToFit(PM);
            }

            myProg += 2 * mystep; modMisc.ProgSetProgress(myProg, true);

            // SurfaceIndices must be filled before CalculateFacadeLengths, which walks only those
            // lists. Surfaces added later by CreateMultipleSurfaces do not appear in them.
            SurfaceIndicesForSpaces(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            CalculateFacadeLengths(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            CalculateSurfacePerimeters(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            CalculateBuildingHeight(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            CalculateInnerWindowCoords(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            // New GUIDs are assigned before CreateMultipleSpaces records each copy's GUID in
            // SubGUIDS. CreateMultipleSurfaces then finds the copies through SpaceIndexFromGUID,
            // so spaces must be multiplied before surfaces.
            GenerateSpaceGUIDs(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            CreateMultipleSpaces(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
            CreateMultipleSurfaces(PM); myProg += mystep; modMisc.ProgSetProgress(myProg, true);
        }



        /// <summary>
        /// For each original surface in a space with a multiplier above 1, this appends copies for
        /// storeys 2..n, each raised by floorHeight*(j-1) and assigned to the space copy whose GUID
        /// is SubGUIDS[j-2], together with copies of its windows. numSurfaces is read once, so the
        /// appended copies are not multiplied again. For example, with multiplier 3 and height 4,
        /// surface "R" gains "R 2" raised by 4 and "R 3" raised by 8.
        /// </summary>
        public static void CreateMultipleSurfaces(clsProjectManager PM)
        {
            //== go thru surfaces and find any multipliers
            int numSurfaces = PM.INP.Surfaces.Count;
            for (int zNum = 0; zNum < numSurfaces; zNum++)
            {
                clsINPSurface sRef = PM.INP.Surfaces[zNum];
                clsINPSpace spaceA = sRef.ParentSpace(PM);
                // On the storey-1 original, horizontal links are re-resolved with storey index 1,
                // because the linked space may itself have been multiplied.
                if (sRef.IsLink())
                {
                    if (sRef.Tilt == 0 || sRef.Tilt == 180)
                    {
                        sRef.LinkSpaceIndex = FindSurfLinkIndex(PM, sRef, sRef.ParentSpaceIndex, 1);
                    }
                }

                int numSpaceMult;
                float floorHeight;
                // When more than one floor is defined, the floor's Multiplier and FloorHeight take
                // precedence. With zero or one floor, the space's own FloorMultiplier and
                // TotalFloorHeight are used.
                if (PM.INP.Floors.Count > 1)
                {
                    floorHeight = PM.INP.Floors[spaceA.ParentFloorIndex].FloorHeight;
                    numSpaceMult = PM.INP.Floors[spaceA.ParentFloorIndex].Multiplier;
                }
                else
                {
                    numSpaceMult = spaceA.FloorMultiplier;
                    floorHeight = spaceA.TotalFloorHeight;
                }

                if (numSpaceMult > 1)
                {
                    int numStart = 2;
                    // When RoofsToOmit is true, the loop starts at the last storey, so only the
                    // top copy is made. With multiplier 3, only j = 3 runs.
                    if (sRef.RoofsToOmit(PM))
                    {
                        numStart = numSpaceMult;
                    }

                    //== start at m 2=
                    for (int j = numStart; j <= numSpaceMult; j++)
                    {
                        // Storey 1 is the original space, so storey j maps to SubGUIDS[j-2].
                        // CreateMultipleSpaces appends those GUIDs in storey order.
                        int newSpaceIndex = modData.SpaceIndexFromGUID(PM, spaceA.SubGUIDS[j - 2]);
                        float yzOffset = floorHeight * (j - 1);

                        clsINPSurface newSurf = new clsINPSurface(sRef);
                        newSurf.VerticalAdjust(yzOffset);
                        newSurf.Name = sRef.Name + " " + j;
                        newSurf.ParentSpaceIndex = newSpaceIndex;
                        PM.INP.Surfaces.Add(newSurf);

                        //== windows=
                        for (int w = 0; w < sRef.WindowIndices.Count; w++)
                        {
                            // The new window's index is recorded as Windows.Count before the Add,
                            // which is exactly the index the Add will give it.
                            newSurf.WindowIndices.Add(PM.INP.Windows.Count);
                            clsINPWindow oldWin = PM.INP.Windows[sRef.WindowIndices[w]];
                            clsINPWindow newWin = new clsINPWindow(oldWin);
                            newWin.VerticalAdjust(yzOffset);
                            newWin.Name = oldWin.Name + " " + j;
                            newWin.ParentSpaceIndex = newSpaceIndex;
                            // Surfaces.Count - 1 is the copy appended just above, so each window
                            // copy points at its own surface copy.
                            newWin.ParentSurfaceIndex = PM.INP.Surfaces.Count - 1;
                            PM.INP.Windows.Add(newWin);
                        }

                        // A horizontal interior copy gets its link from FindSurfLinkIndex for
                        // storey j. A vertical one links to storey j's copy of the linked space,
                        // so that space needs at least j-1 sub GUIDs.
                        if (sRef.SType == modEnums.SurfaceType.InteriorWall)
                        {
                            if (sRef.Tilt == 0 || sRef.Tilt == 180)
                            {
                                newSurf.LinkSpaceIndex = FindSurfLinkIndex(PM, sRef, newSpaceIndex, j);
                            }
                            else
                            {
                                clsINPSpace newLinkSpace = sRef.LinkSpace(PM);
                                newSurf.LinkSpaceIndex = modData.SpaceIndexFromGUID(PM, newLinkSpace.SubGUIDS[j - 2]);
                            }
                        }
                    }
                }
            }
        } // end sub CreateMultipleSurfaces
        ///////////////////////////////////////////////////

        public static void CreateDummyFloorsForSpaces(clsProjectManager PM)
        {
            //== for tas3d with autofit - create dummy floors in any spaces without them=
            //== to ensure proper ceiling height...=

            bool aFloorWasMade = false;

            // For each space, this scans the surfaces it owns or is linked by. Vertical surfaces
            // with vertices set foundCeiling and track the lowest wall Z in floorZ. An owned
            // tilt-180 surface, or another space's tilt-0 surface linking here, counts as a floor
            // and ends the scan.
            int numSpaces = PM.INP.Spaces.Count;
            for (int s = 0; s < numSpaces; s++)
            {
                clsINPSpace space = PM.INP.Spaces[s];
                bool foundFloor = false;
                bool foundCeiling = false;
                float floorZ = 0;

                int numSurfaces = PM.INP.Surfaces.Count;
                for (int i = 0; i < numSurfaces; i++)
                {
                    clsINPSurface surfRef = PM.INP.Surfaces[i];
                    if (surfRef.ParentSpaceIndex == s || surfRef.LinkSpaceIndex == s)
                    {
                        // Only tilt 90 surfaces with generated points contribute. floorZ starts at
                        // the first such wall's LowestZ and is lowered by any later wall.
                        if (surfRef.Tilt == 90)
                        {
                            if (surfRef.NumGeomPoints > 0)
                            {
                                if (!foundCeiling)
                                {
                                    floorZ = surfRef.LowestZ();
                                }
                                else
                                {
                                    if (surfRef.LowestZ() < floorZ)
                                    {
                                        floorZ = surfRef.LowestZ();
                                    }
                                }

                                foundCeiling = true;
                            }
                        }

                        // A tilt-0 surface owned by another space but linking here is that space's
                        // ceiling, and so it is this space's floor.
                        if (surfRef.Tilt == 180)
                        {
                            if (surfRef.ParentSpaceIndex == s)
                            {
                                foundFloor = true;
                                break;
                            }
                        }
                        else if (surfRef.Tilt == 0)
                        {
                            if (surfRef.LinkSpaceIndex == s)
                            {
                                foundFloor = true;
                                break;
                            }
                        }
                    }
                }

                // A dummy is made only when walls exist but no floor does. It is an adiabatic
                // interior surface at the lowest wall Z with UsePolygon false, so later polygon
                // passes leave it alone.
                if (foundCeiling && !foundFloor)
                {
                    aFloorWasMade = true;
                    clsINPSurface newSurf = new clsINPSurface();
                    newSurf.Tilt = 180;
                    newSurf.UsePolygon = false;
                    newSurf.SType = modEnums.SurfaceType.InteriorWall;
                    newSurf.IntWallType = modEnums.IntWallType.Adiabatic;
                    newSurf.ConstructionName = "Dummy Adiabatic Floor";
                    newSurf.Name = space.Name + " Dummy Adiabatic Floor";
                    newSurf.ParentSpaceIndex = s;
                    newSurf.TasAltitude = floorZ;
                    PM.INP.Surfaces.Add(newSurf);

                    modMisc.AddCommentToLogFile(PM, "Created dummy surface to replace missing floor in space " + space.Name);
                }
            }

            // A single construction is added after the loop, however many dummies were made. Its
            // Name matches the ConstructionName given to every dummy surface.
            if (aFloorWasMade)
            {
                PM.INP.WithDummyFloor = true;

                clsINPConstruction newCons = new clsINPConstruction();
                newCons.ConsType = modEnums.ConstructionType.Unspecified;
                newCons.IsExposedOrGround = false;
                newCons.Name = "Dummy Adiabatic Floor";
                newCons.LayersIndex = -789;
                PM.INP.Constructions.Add(newCons);
            }
        }

        /// <summary>
        /// Vertical surfaces get a plan perimeter of 0. Every other surface computes its own
        /// through CalcPlanPerimeter.
        /// </summary>
        public static void CalculateSurfacePerimeters(clsProjectManager PM)
        {
            int numSurf = PM.INP.Surfaces.Count;
            for (int thisSurf = 0; thisSurf < numSurf; thisSurf++)
            {
                clsINPSurface surfRef = PM.INP.Surfaces[thisSurf];

                if (surfRef.Tilt == 90) surfRef.PlanPerimeter = 0;
                else surfRef.CalcPlanPerimeter();
            }
        }

        /// <summary>
        /// Each inner corner moves along its edge by the fraction FrameWidth/Width, or
        /// FrameWidth/Height for the Z pair. For example, with X[0]=0, X[1]=2, Width 2 and
        /// FrameWidth 0.1, the inner values are 0.1 and 1.9.
        /// </summary>
        public static void CalculateInnerWindowCoords(clsProjectManager PM)
        {
            int numWin = PM.INP.Windows.Count;
            for (int thisWin = 0; thisWin < numWin; thisWin++)
            {
                clsINPWindow winRef = PM.INP.Windows[thisWin];
                winRef.InnerX[0] = winRef.X[0] + winRef.FrameWidth / winRef.Width * (winRef.X[1] - winRef.X[0]);
                winRef.InnerX[1] = winRef.X[1] - winRef.FrameWidth / winRef.Width * (winRef.X[1] - winRef.X[0]);
                winRef.InnerX[2] = winRef.X[2] + winRef.FrameWidth / winRef.Width * (winRef.X[3] - winRef.X[2]);
                winRef.InnerX[3] = winRef.X[3] - winRef.FrameWidth / winRef.Width * (winRef.X[3] - winRef.X[2]);
                winRef.InnerY[0] = winRef.Y[0] + winRef.FrameWidth / winRef.Width * (winRef.Y[1] - winRef.Y[0]);
                winRef.InnerY[1] = winRef.Y[1] - winRef.FrameWidth / winRef.Width * (winRef.Y[1] - winRef.Y[0]);
                winRef.InnerY[2] = winRef.Y[2] + winRef.FrameWidth / winRef.Width * (winRef.Y[3] - winRef.Y[2]);
                winRef.InnerY[3] = winRef.Y[3] - winRef.FrameWidth / winRef.Width * (winRef.Y[3] - winRef.Y[2]);
                // Windows carry only two Z values, bottom (Z[0]) and top (Z[1]), as written by
                // CalculateWindowCoordinates. The frame is therefore trimmed from each end of that
                // single span.
                winRef.InnerZ[0] = winRef.Z[0] + winRef.FrameWidth / winRef.Height * (winRef.Z[1] - winRef.Z[0]);
                winRef.InnerZ[1] = winRef.Z[1] - winRef.FrameWidth / winRef.Height * (winRef.Z[1] - winRef.Z[0]);
            }
        }

        /// <summary>
        /// This finds pairs of horizontal, window-less, non-polygon surfaces that agree on tilt,
        /// parent, type, link, ZCoord, construction and surface properties. It adds the second
        /// one's Area to the first and deletes the second.
        /// </summary>
        public static void MergeCoplanarFloorsRoofs(clsProjectManager PM)
        {
            int numSurfaces = PM.INP.Surfaces.Count;
            for (int s1 = 0; s1 < numSurfaces; s1++)
            {
                clsINPSurface sRef1 = PM.INP.Surfaces[s1];
                if (sRef1.Tilt != 0 && sRef1.Tilt != 180) continue;
                if (sRef1.NumWindows() != 0) continue;
                if (sRef1.UsePolygon) continue;

                for (int s2 = s1 + 1; s2 < numSurfaces; s2++)
                {
                    clsINPSurface sRef2 = PM.INP.Surfaces[s2];

                    if (sRef1.Tilt != sRef2.Tilt) continue;
                    if (sRef1.ParentSpaceIndex != sRef2.ParentSpaceIndex) continue;
                    if (sRef1.SType != sRef2.SType) continue;
                    if (sRef1.LinkSpaceIndex != sRef2.LinkSpaceIndex) continue;
                    if (sRef1.ZCoord != sRef2.ZCoord) continue;
                    if (sRef1.ConstructionName != sRef2.ConstructionName) continue;
                    if (sRef2.NumWindows() != 0) continue;
                    if (sRef1.InsideSolAbs != sRef2.InsideSolAbs) continue;
                    if (sRef1.IntWallType != sRef2.IntWallType) continue;
                    if (sRef1.OutsideEmiss != sRef2.OutsideEmiss) continue;
                    if (sRef2.UsePolygon) continue;

                    // Exterior flat roofs must also lie roughly near each other. Floors and
                    // interior horizontal surfaces merge on the attribute checks alone.
                    if (sRef1.SType != modEnums.SurfaceType.InteriorWall && sRef1.Tilt == 0)
                    {
                        if (!SurfacesCloseRough(sRef1, sRef2)) continue;
                    }


                    // After the delete, numSurfaces and s2 are both decremented, so the loop
                    // re-examines the slot the deletion refilled.
                    sRef1.Area += sRef2.Area;
                    PM.INP.DeleteSurface(s2);
                    numSurfaces -= 1;
                    s2 -= 1;
                }
            }
        }

        /// <summary>
        /// This repeats whole passes over the spaces until a pass adjusts nothing. Each successful
        /// fit sets Adjusted on the surface and AdjustedFloor/AdjustedCeiling on the space, and
        /// those flags stop the same fit from being tried again, which is what lets the loop end.
        /// </summary>
        public static void AdjustFloorsRoofsToFit(clsProjectManager PM)
        {
            Int32 numSpaces = PM.INP.Spaces.Count;
            clsINPSurface surfRef;
            clsINPSurface roofSlopingRef = null;
            clsINPSurface roofSlopingRef2 = null;
            clsINPSurface floorRef = null;

            int surf;

            int attempts = 0;
            bool foundAdjustable;
            do
            {
                attempts += 1;
                foundAdjustable = false;
                // Later spaces can benefit from earlier fits in the same pass, because the
                // fill-gap steps subtract the outlines of neighbouring floors that may just have
                // been adjusted.
                for (int s = 0; s < numSpaces; s++)
                {
                    //== go thru roofs and floors=
                    surf = 0;
                    // The chosen references are cleared for each space, so nothing found for the
                    // previous space carries over.
                    roofSlopingRef = null;
                    roofSlopingRef2 = null;
                    floorRef = null;

                    clsINPSpace spaceRef = PM.INP.Spaces[s];
                    if (spaceRef.AdjustedCeiling && spaceRef.AdjustedFloor) continue; //== don't need to do anything else=


                    List<clsINPSurface> floors = new List<clsINPSurface>();
                    List<clsINPSurface> flatRoofs = new List<clsINPSurface>();
                    List<clsINPSurface> roofs = new List<clsINPSurface>();

                    int numSubSurfs = PM.INP.Surfaces.Count;
                    for (int i = 0; i < numSubSurfs; i++)
                    {
                        surfRef = PM.INP.Surfaces[i];

                        // The operator && binds tighter than ||, so this reads as: owned by s, or
                        // an interior surface linking to s. Only interior surfaces can act as
                        // another space's floor or ceiling here.
                        if (surfRef.ParentSpaceIndex == s || surfRef.SType == modEnums.SurfaceType.InteriorWall && surfRef.LinkSpaceIndex == s)
                        {
                            if (surfRef.ParentSpaceIndex == s)
                            {
                                //== this space is parent of surface=
                                if (surfRef.Tilt < 90)
                                {
                                    roofs.Add(surfRef);
                                    if (surfRef.Tilt == 0) flatRoofs.Add(surfRef);

                                    // roofSlopingRef keeps the first non-polygon roof, and
                                    // roofSlopingRef2 keeps the most recent later one. Only those
                                    // two are used by the two-slope fit.
                                    if (!surfRef.UsePolygon)
                                    {
                                        //== not auto generated roof (since it has been altered)=
                                        if (roofSlopingRef == null)
                                        {
                                            roofSlopingRef = surfRef;
                                        }
                                        else
                                        {
                                            roofSlopingRef2 = surfRef;
                                        }
                                    }

                                    // surf counts owned exterior roofs (tilt below 90). The
                                    // two-slope fit requires exactly two.
                                    if (surfRef.SType == modEnums.SurfaceType.ExteriorWall)
                                    {
                                        surf += 1;
                                    }
                                }
                                else if (surfRef.Tilt == 180)
                                {
                                    floors.Add(surfRef);
                                    if (!surfRef.UsePolygon)
                                    {
                                        floorRef = surfRef;
                                    }
                                }
                            }
                            else
                            {
                                //== this space is linked by another=
                                if (surfRef.Tilt > 90)
                                {
                                    //== so it is ceiling of this space=
                                    roofs.Add(surfRef);
                                    // A linked surface with tilt above 90 is the other space's
                                    // floor, so it is the ceiling here. It counts as flat when its
                                    // tilt is exactly 180.
                                    if (surfRef.Tilt == 180) flatRoofs.Add(surfRef);

                                    if (!surfRef.UsePolygon)
                                    {
                                        //== not auto generated roof (since it has been altered)=
                                        if (roofSlopingRef == null)
                                        {
                                            roofSlopingRef = surfRef;
                                        }
                                        else
                                        {
                                            roofSlopingRef2 = surfRef;
                                        }
                                    }
                                }
                                else if (surfRef.Tilt == 0)
                                {
                                    //== so it is floor of this space=
                                    floors.Add(surfRef);
                                    if (!surfRef.UsePolygon)
                                    {
                                        floorRef = surfRef;
                                    }
                                }
                            }
                        }
                    }

                    if (!spaceRef.AdjustedCeiling)
                    {
                        // A lone, non-polygon, unadjusted roof is reshaped to the wall outline.
                        // roofs.Count == 1 guarantees that roofSlopingRef is that roof.
                        if (roofs.Count == 1 && roofSlopingRef != null && !roofSlopingRef.Adjusted)
                        {

                            if (AdjustRoofToFitSpace(PM, spaceRef, roofSlopingRef)) foundAdjustable = true;
                        }
                    }

                    // A lone non-polygon floor is replaced by the full wall footprint, in the
                    // winding ClockwiseFootprint gives.
                    if (!spaceRef.AdjustedFloor && floors.Count == 1 && floorRef != null && !floorRef.Adjusted)
                    {
                        if (AdjustFloorToFitSpace(PM, spaceRef, floorRef)) foundAdjustable = true;
                    }

                    if (!spaceRef.AdjustedCeiling)
                    {
                        // A space whose roof is exactly two owned exterior sloping surfaces is
                        // split along their ridge. All four flags are set here, because
                        // AdjustTwoSlopingRoofs returns nothing to test.
                        if (surf == 2 && roofs.Count == 2)
                        {
                            //== roof in two sloping halves=
                            if (roofSlopingRef != null && roofSlopingRef2 != null)
                            {
                                if (!roofSlopingRef.Adjusted && !roofSlopingRef2.Adjusted)
                                {
                                    AdjustTwoSlopingRoofs(PM, spaceRef);
                                    spaceRef.AdjustedCeiling = true;
                                    roofSlopingRef.Adjusted = true;
                                    roofSlopingRef2.Adjusted = true;
                                    foundAdjustable = true;
                                }
                            }
                        }
                    }

                    // When exactly one floor is still unadjusted and non-polygon, its outline
                    // becomes the footprint with every other floor's outline cut out. For example,
                    // a 10x10 footprint with a 4x4 floor in one corner leaves an L shape.
                    int numNowAdjusted = 0;
                    foreach (clsINPSurface thisRef in floors)
                    {
                        if (!thisRef.Adjusted && !thisRef.UsePolygon)
                        {
                            floorRef = thisRef;
                            numNowAdjusted += 1;
                        }
                    }

                    if (numNowAdjusted == 1 && AdjustFloorToFillGap(PM, spaceRef, floorRef, floors)) foundAdjustable = true;

                    // The ceiling gap-fill is only tried when every roof is flat, because bites
                    // are plan outlines and ignore slope.
                    if (roofs.Count == flatRoofs.Count)
                    {
                        numNowAdjusted = 0;
                        foreach (clsINPSurface thisRef in flatRoofs)
                        {
                            if (!thisRef.Adjusted && !thisRef.UsePolygon)
                            {
                                roofSlopingRef = thisRef;
                                numNowAdjusted += 1;
                            }
                        }

                        if (numNowAdjusted == 1 && AdjustCeilingToFillGap(PM, spaceRef, roofSlopingRef, flatRoofs)) foundAdjustable = true;
                    }
                }
            } while (foundAdjustable);
        }

        /// <summary>
        /// This returns the space's plan outline from its walls, falling back to the polygon's wall
        /// coordinates only when the walls give nothing and the space uses a polygon. A broken
        /// chain (null) or too few walls (empty array) is logged and returns null.
        /// </summary>
        private static float[,] GetSpaceFootprint(clsProjectManager PM, clsINPSpace space)
        {
            float[,] myWalls = GetAllWallCoords(PM, space);
            if (myWalls == null || myWalls.Length == 0)
            {
                if (space.UsePolygon)
                {
                    // PolygonIndex is assumed to have been resolved by the polygon name-to-index
                    // passes.
                    myWalls = PM.INP.Polygons[space.PolygonIndex].WallCoords();
                }
            }

            if (myWalls == null)
            {
                modMisc.AddDebugCommentToLogFile(PM, "Failed to get wall coordinates to fix floor (broken link) in space " + space.Name);
                return null;
            }

            if (myWalls.Length == 0)
            {
                modMisc.AddDebugCommentToLogFile(PM, "Failed to get wall coordinates to fix floor (too few walls) in space " + space.Name);
                return null;
            }

            return myWalls;
        }

        /// <summary>
        /// This cuts the bite outline out of the footprint by splicing at a shared vertex:
        /// footprint up to the shared point, the bite all the way round in opposite winding, then
        /// the rest of the footprint. The caller passes the footprint in ClockwiseFootprint order,
        /// and the bite is turned into AntiClockwiseFootprint order so the two walks run opposite
        /// ways.
        /// </summary>
        private static float[,] BiteFromFootprint(clsProjectManager PM, float[,] footprint, float[,] bite)
        {
            if (footprint == null)
            {
                return null;
            }

            // A bite whose winding cannot be determined makes the whole cut fail, and the callers
            // then leave their surface untouched.
            bite = AntiClockwiseFootprint(PM, bite);
            if (bite == null) return null;

            // Shared points are matched within 0.01 by distance. The first match in footprint
            // order is used.
            int[] connectPoint = FootprintsShareAPoint(footprint, bite);
            bool doneDice = false;
            if (connectPoint == null)
            {
                //== no shared point - dice up the edges and try again=
                footprint = DiceUp(footprint, 0.05f);
                bite = DiceUp(bite, 0.01f);

                connectPoint = FootprintsShareAPoint(footprint, bite);
                if (connectPoint == null) return null;

                doneDice = true;
            }

            int fpSz = footprint.GetLength(1);
            int biteSz = bite.GetLength(1);

            // The output size always equals the points copied. For example, with footprint 4, bite
            // 4 and shared indices 0 and 0, the copy is 1 + 4 + 1 + 4 = 10, which is 4 + 4 + 2.
            // The repeated shared points are removed by PurgeRedundant.
            float[,] myPoints = new float[2, fpSz + biteSz + 2];
            int pNum = 0;

            for (int i = 0; i <= connectPoint[0]; i++)
            {
                myPoints[0, pNum] = footprint[0, i];
                myPoints[1, pNum] = footprint[1, i];
                pNum += 1;
            }

            for (int i = connectPoint[1]; i < biteSz; i++)
            {
                myPoints[0, pNum] = bite[0, i];
                myPoints[1, pNum] = bite[1, i];
                pNum += 1;
            }

            for (int i = 0; i <= connectPoint[1]; i++)
            {
                myPoints[0, pNum] = bite[0, i];
                myPoints[1, pNum] = bite[1, i];
                pNum += 1;
            }

            for (int i = connectPoint[0]; i < fpSz; i++)
            {
                myPoints[0, pNum] = footprint[0, i];
                myPoints[1, pNum] = footprint[1, i];
                pNum += 1;
            }

            // Diced outlines contain many near-collinear points, so a looser slope tolerance is
            // used to merge them back.
            if (doneDice)
            {
                myPoints = PurgeRedundant(myPoints, 0.05f);
            }
            else
            {
                myPoints = PurgeRedundant(myPoints, 0.005f);
            }

            return myPoints;
        }

        /// <summary>
        /// Each floor in myBites other than the target is cut from the clockwise footprint in turn.
        /// Only when every cut succeeds is the result written into the target floor, flat at its
        /// TasAltitude. Any failure returns false and leaves the floor unchanged.
        /// </summary>
        private static bool AdjustFloorToFillGap(clsProjectManager PM, clsINPSpace space, clsINPSurface floor, List<clsINPSurface> myBites)
        {
            float[,] tempCoords = GetSpaceFootprint(PM, space);
            if (tempCoords == null)
            {
                return false;
            }

            tempCoords = ClockwiseFootprint(PM, tempCoords);
            if (tempCoords == null) return false;

            foreach (clsINPSurface sRef in myBites)
            {
                if (sRef != floor)
                {
                    tempCoords = BiteFromFootprint(PM, tempCoords, sRef.XYCoords());

                    if (tempCoords == null)
                    {
                        return false;
                    }
                }
            }

            // GetUpperBound(1) + 1 is the number of columns, which is the number of points.
            floor.SetNumGeomPoints(tempCoords.GetUpperBound(1) + 1);
            floor.Adjusted = true;
            space.AdjustedFloor = true;
            for (int p = 0; p < floor.NumGeomPoints; p++)
            {
                floor.X[p] = tempCoords[0, p];
                floor.Y[p] = tempCoords[1, p];
                floor.Z[p] = floor.TasAltitude;
            }

            return true;
        }

        /// <summary>
        /// Works like AdjustFloorToFillGap, but for a flat ceiling. The result is reversed into
        /// AntiClockwiseFootprint order before it is written, which is the opposite winding to
        /// floors.
        /// </summary>
        private static bool AdjustCeilingToFillGap(clsProjectManager PM, clsINPSpace space, clsINPSurface ceiling, List<clsINPSurface> myBites)
        {
            float[,] tempCoords = GetSpaceFootprint(PM, space);
            if (tempCoords == null)
            {
                return false;
            }

            tempCoords = ClockwiseFootprint(PM, tempCoords);
            if (tempCoords == null) return false;

            foreach (clsINPSurface sRef in myBites)
            {
                if (sRef != ceiling)
                {
                    tempCoords = BiteFromFootprint(PM, tempCoords, sRef.XYCoords());

                    if (tempCoords == null)
                    {
                        return false;
                    }
                }
            }

            tempCoords = AntiClockwiseFootprint(PM, tempCoords);
            if (tempCoords == null) return false;

            ceiling.SetNumGeomPoints(tempCoords.GetUpperBound(1) + 1);
            ceiling.Adjusted = true;
            space.AdjustedCeiling = true;
            for (int p = 0; p < ceiling.NumGeomPoints; p++)
            {
                ceiling.X[p] = tempCoords[0, p];
                ceiling.Y[p] = tempCoords[1, p];
                ceiling.Z[p] = ceiling.TasAltitude;
            }

            return true;
        }

        /// <summary>
        /// Sets the floor to the whole footprint in ClockwiseFootprint order, with every Z at
        /// TasAltitude.
        /// </summary>
        private static bool AdjustFloorToFitSpace(clsProjectManager PM, clsINPSpace space, clsINPSurface floor)
        {
            float[,] tempCoords = GetSpaceFootprint(PM, space);
            if (tempCoords == null)
            {
                return false;
            }

            floor.SetNumGeomPoints(tempCoords.GetUpperBound(1) + 1);
            floor.Adjusted = true;
            space.AdjustedFloor = true;

            tempCoords = ClockwiseFootprint(PM, tempCoords);
            if (tempCoords == null) return false;

            for (int p = 0; p < floor.NumGeomPoints; p++)
            {
                floor.X[p] = tempCoords[0, p];
                floor.Y[p] = tempCoords[1, p];
                floor.Z[p] = floor.TasAltitude;
            }

            return true;
        }

        /// <summary>
        /// Sets the roof outline to the wall outline. Sloping roofs get each new vertex's Z from
        /// the plane through their first three existing vertices, so the slope is kept. For
        /// example, with the plane z = 0.5x + 3, a vertex at x = 4 gets z = 5.
        /// </summary>
        public static bool AdjustRoofToFitSpace(clsProjectManager PM, clsINPSpace space, clsINPSurface roof)
        {
            float[,] tempCoords = GetAllWallCoords(PM, space);
            if (tempCoords == null)
            {
                modMisc.AddDebugCommentToLogFile(PM, "Failed to get wall coordinates to fix roof (broken link) in space " + space.Name);
                return false;
            }

            if (tempCoords.Length == 0)
            {
                modMisc.AddDebugCommentToLogFile(PM, "Failed to get wall coordinates to fix roof (too few walls) in space " + space.Name);
                return false;
            }

            roof.SetNumGeomPoints(tempCoords.GetUpperBound(1) + 1);
            roof.Adjusted = true;
            space.AdjustedCeiling = true;

            float CX = 0;
            float CY = 0;
            float CZ = 0;

            // Horizontal roofs keep CX, CY and CZ at 0 and use TasAltitude instead, because a
            // horizontal plane has no solvable z(x, y) from GetPlaneEq's steps without the tilt
            // check.
            if (roof.Tilt != 0 && roof.Tilt != 180)
            {
                GetPlaneEq(roof, ref CX, ref CY, ref CZ);
            }

            // Winding code 1 is written in reverse index order and any other code is written as
            // is. Both branches fill the same points with the same Z rule.
            if (CheckWindingIsClockwise(PM, tempCoords, true) == 1)
            {
                //== roof coords need to be in anticlockwise order, when facing inwards from exterior=
                for (int p = 0; p < roof.NumGeomPoints; p++)
                {
                    roof.X[p] = tempCoords[0, roof.NumGeomPoints - 1 - p];
                    roof.Y[p] = tempCoords[1, roof.NumGeomPoints - 1 - p];
                    if (roof.Tilt == 180 || roof.Tilt == 0)
                    {
                        roof.Z[p] = roof.TasAltitude;
                    }
                    else
                    {
                        roof.Z[p] = CX * roof.X[p] + CY * roof.Y[p] + CZ;
                    }
                }
            }
            else
            {
                //== no reversal required=
                for (int p = 0; p < roof.NumGeomPoints; p++)
                {
                    roof.X[p] = tempCoords[0, p];
                    roof.Y[p] = tempCoords[1, p];
                    if (roof.Tilt == 180 || roof.Tilt == 0)
                    {
                        roof.Z[p] = roof.TasAltitude;
                    }
                    else
                    {
                        roof.Z[p] = CX * roof.X[p] + CY * roof.Y[p] + CZ;
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Splits the wall outline between the space's first two owned exterior sloping roofs along
        /// the ridge where their planes meet. Each roof's new points get Z from its own plane. If
        /// the outline cannot be read, or the ridge crosses the outline more than twice, the roofs
        /// are left unchanged.
        /// </summary>
        public static void AdjustTwoSlopingRoofs(clsProjectManager PM, clsINPSpace space)
        {
            float[,] tempCoords = GetAllWallCoords(PM, space);
            if (tempCoords == null)
            {
                modMisc.AddDebugCommentToLogFile(PM, "Failed to get wall coordinates to fix roof (broken link) in space " + space.Name);
                return;
            }

            if (tempCoords.Length == 0)
            {
                modMisc.AddDebugCommentToLogFile(PM, "Failed to get wall coordinates to fix roof (too few walls) in space " + space.Name);
                return;
            }

            clsINPSurface roof1;
            clsINPSurface roof2 = null;

            roof1 = null;

            // Only owned exterior roofs with tilt below 90 count, and the search stops at the
            // second one found.
            for (int i = 0; i < PM.INP.Surfaces.Count; i++)
            {
                clsINPSurface tempSurf = PM.INP.Surfaces[i];
                if (tempSurf.ParentSpace(PM) != space) continue;
                if (tempSurf.SType != modEnums.SurfaceType.ExteriorWall) continue;
                if (tempSurf.Tilt >= 90) continue;

                if (roof1 == null)
                {
                    roof1 = tempSurf;
                }
                else
                {
                    roof2 = tempSurf;
                    break;
                }
            }

            if (roof1.Tilt == 0 && roof2.Tilt == 0) return;

            float r1CX = 0;
            float r1CY = 0;
            float r1CZ = 0;
            float r2CX = 0;
            float r2CY = 0;
            float r2CZ = 0;
            GetPlaneEq(roof1, ref r1CX, ref r1CY, ref r1CZ);
            GetPlaneEq(roof2, ref r2CX, ref r2CY, ref r2CZ);
            float eqY = r2CX - r1CX;
            float eqZ = r2CZ - r1CZ;
            // Setting the two plane equations equal gives y = eqY*x + eqZ only when the CY terms
            // differ. For example, z = 0.5y and z = -0.5y + 10 give eqY = 0 and eqZ = 10, so the
            // ridge is y = 10.
            if (r1CY == r2CY) modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1011");

            // Both terms are divided by (r1CY - r2CY), which the check above guarantees is not
            // zero.
            eqY = eqY / (r1CY - r2CY);
            eqZ = eqZ / (r1CY - r2CY);

            //====
            const float extraRoof = 1000000;
            float[] prevCoords = new float[2];
            float[] floorCoords = new float[2];
            float[] wall2Coords = new float[2];
            float[] wall1Coords = new float[2];
            float[] tempCross = new float[2];

            // The ridge starts as a segment reaching 1,000,000 either way in x, so it spans any
            // outline. The loop below then pulls its ends in to outline vertices that lie on it.
            wall2Coords[0] = -extraRoof;
            wall2Coords[1] = eqY * wall2Coords[0] + eqZ;
            wall1Coords[0] = extraRoof;
            wall1Coords[1] = eqY * wall1Coords[0] + eqZ;

            List<float> pX1 = new List<float>();
            List<float> pZ1 = new List<float>();
            List<float> pX2 = new List<float>();
            List<float> pZ2 = new List<float>();

            int crossings = 0;
            float[] crossLine = modPolygon.LineEquationFromPoints(wall2Coords, wall1Coords);
            for (int i = 0; i <= tempCoords.GetUpperBound(1); i++)
            {
                // LineEquationFromPoints returns [slope, intercept, vertical flag], as used by
                // LinesCross. A vertical ridge (flag 1) skips the snapping.
                if (crossLine[2] != 1)
                {
                    //== not vertical line=
                    if (wall2Coords[0] != tempCoords[0, i] || wall2Coords[1] != tempCoords[1, i])
                    {
                        if (wall1Coords[0] != tempCoords[0, i] || wall1Coords[1] != tempCoords[1, i])
                        {
                            float xMin = Math.Min(wall2Coords[0], wall1Coords[0]);
                            float xMax = Math.Max(wall2Coords[0], wall1Coords[0]);
                            if (tempCoords[0, i] >= xMin && tempCoords[0, i] <= xMax)
                            {
                                float xexy = crossLine[0] * tempCoords[0, i] + crossLine[1];
                                if (modMisc.IsWithin(0.001f, xexy, tempCoords[1, i]))
                                {
                                    //== found point on line - replace end of line with it=
                                    float xav = 0;
                                    // The mean x of the outline decides whether an on-ridge vertex
                                    // replaces the left or the right end of the ridge segment.
                                    for (int j = 0; j <= tempCoords.GetUpperBound(1); j++)
                                    {
                                        xav += tempCoords[0, j];
                                    }

                                    xav /= tempCoords.GetUpperBound(1) + 1;
                                    if (tempCoords[0, i] < xav)
                                    {
                                        //== Left=
                                        if (wall2Coords[0] < wall1Coords[0])
                                        {
                                            //=== going from left to right=
                                            wall2Coords[0] = tempCoords[0, i];
                                            wall2Coords[1] = tempCoords[1, i];
                                        }
                                        else
                                        {
                                            //=== going from right to left=
                                            wall1Coords[0] = tempCoords[0, i];
                                            wall1Coords[1] = tempCoords[1, i];
                                        }
                                    }
                                    else
                                    {
                                        //== Right=
                                        if (wall2Coords[0] > wall1Coords[0])
                                        {
                                            //== going from right to left=
                                            wall2Coords[0] = tempCoords[0, i];
                                            wall2Coords[1] = tempCoords[1, i];
                                        }
                                        else
                                        {
                                            //== going from left to right=
                                            wall1Coords[0] = tempCoords[0, i];
                                            wall1Coords[1] = tempCoords[1, i];
                                        }
                                    }

                                    // Setting i to -1 restarts the scan after each snap, so every
                                    // vertex is tested against the shortened segment. A snapped
                                    // vertex now equals an end and is skipped, so the loop ends.
                                    i = -1;
                                }
                            }
                        }
                    }
                }
            }

            //== Beginning of the crossing process=
            for (int i = 0; i <= tempCoords.GetUpperBound(1); i++)
            {
                // Each outline edge runs from prevCoords to floorCoords, starting with the edge
                // from the last vertex to vertex 0.
                floorCoords[0] = tempCoords[0, i];
                floorCoords[1] = tempCoords[1, i];
                if (i == 0)
                {
                    prevCoords[0] = tempCoords[0, tempCoords.GetUpperBound(1)];
                    prevCoords[1] = tempCoords[1, tempCoords.GetUpperBound(1)];
                }
                else
                {
                    prevCoords[0] = tempCoords[0, i - 1];
                    prevCoords[1] = tempCoords[1, i - 1];
                }

                //== check for crossing of two lines=
                //----> prev -> floor = wall line
                //----> wall2 -> wall1 = ridge line
                if (LinesCross(PM, prevCoords, floorCoords, wall2Coords, wall1Coords, ref tempCross[0], ref tempCross[1]))
                {
                    // Points before the first crossing and after the second go to chain 1, and
                    // points between the crossings go to chain 2. Each crossing point is added to
                    // both chains. The pZ lists hold plan y values.
                    crossings += 1;
                    if (crossings > 2) return;

                    if (crossings == 1)
                    {
                        pX1.Add(prevCoords[0]);
                        pZ1.Add(prevCoords[1]);
                        pX1.Add(tempCross[0]);
                        pZ1.Add(tempCross[1]);
                        pX2.Add(tempCross[0]);
                        pZ2.Add(tempCross[1]);
                    }
                    else
                    {
                        pX2.Add(prevCoords[0]);
                        pZ2.Add(prevCoords[1]);
                        pX2.Add(tempCross[0]);
                        pZ2.Add(tempCross[1]);
                        pX1.Add(tempCross[0]);
                        pZ1.Add(tempCross[1]);
                    }
                }
                else
                {
                    if (crossings == 1)
                    {
                        pX2.Add(prevCoords[0]);
                        pZ2.Add(prevCoords[1]);
                    }
                    else
                    {
                        pX1.Add(prevCoords[0]);
                        pZ1.Add(prevCoords[1]);
                    }
                }
            }

            // An outline the ridge never crosses leaves a chain empty, and both roofs are left as
            // they were.
            if (pX1.Count == 0) return;
            if (pX2.Count == 0) return;

            // Chain 1 is given to roof1 when one of its points matches roof1's current first
            // vertex within 0.001. Otherwise the chains are given the other way round.
            bool adjustingR2 = false;
            //----> we now know where to put the points in roof 2 - the other way round to how we have written to coords arrays=
            for (int i = 0; i < pX1.Count; i++)
            {
                if (!modMisc.IsWithin(0.001f, pX1[i], roof1.X[0])) continue;
                if (!modMisc.IsWithin(0.001f, pZ1[i], roof1.Y[0])) continue;

                adjustingR2 = true;
                break;
            }

            if (adjustingR2)
            {
                //== the other way round...=
                roof1.SetNumGeomPoints(pX1.Count);
                roof2.SetNumGeomPoints(pX2.Count);

                if (CheckWindingIsClockwise(PM, tempCoords, true) == 1)
                {
                    //== roof coords need to be in anticlockwise order, when facing inwards from exterior=
                    for (int p = 0; p < roof1.NumGeomPoints; p++)
                    {
                        roof1.X[p] = pX1[roof1.NumGeomPoints - 1 - p];
                        roof1.Y[p] = pZ1[roof1.NumGeomPoints - 1 - p];
                        roof1.Z[p] = r1CX * roof1.X[p] + r1CY * roof1.Y[p] + r1CZ;
                    }

                    for (int p = 0; p < roof2.NumGeomPoints; p++)
                    {
                        roof2.X[p] = pX2[roof2.NumGeomPoints - 1 - p];
                        roof2.Y[p] = pZ2[roof2.NumGeomPoints - 1 - p];
                        roof2.Z[p] = r2CX * roof2.X[p] + r2CY * roof2.Y[p] + r2CZ;
                    }
                }
                else
                {
                    //== no reversal required=
                    for (int p = 0; p < roof1.NumGeomPoints; p++)
                    {
                        roof1.X[p] = pX1[p];
                        roof1.Y[p] = pZ1[p];
                        roof1.Z[p] = r1CX * roof1.X[p] + r1CY * roof1.Y[p] + r1CZ;
                    }

                    for (int p = 0; p < roof2.NumGeomPoints; p++)
                    {
                        roof2.X[p] = pX2[p];
                        roof2.Y[p] = pZ2[p];
                        roof2.Z[p] = r2CX * roof2.X[p] + r2CY * roof2.Y[p] + r2CZ;
                    }
                }
            }
            else
            {
                // In this branch roof2 takes chain 1 and roof1 takes chain 2. The winding and
                // plane rules are the same as above.
                roof2.SetNumGeomPoints(pX1.Count);
                roof1.SetNumGeomPoints(pX2.Count);

                if (CheckWindingIsClockwise(PM, tempCoords, true) == 1)
                {
                    //== roof coords need to be in anticlockwise order, when facing inwards from exterior=
                    for (int p = 0; p < roof2.NumGeomPoints; p++)
                    {
                        roof2.X[p] = pX1[roof2.NumGeomPoints - 1 - p];
                        roof2.Y[p] = pZ1[roof2.NumGeomPoints - 1 - p];
                        roof2.Z[p] = r2CX * roof2.X[p] + r2CY * roof2.Y[p] + r2CZ;
                    }

                    for (int p = 0; p < roof1.NumGeomPoints; p++)
                    {
                        roof1.X[p] = pX2[roof1.NumGeomPoints - 1 - p];
                        roof1.Y[p] = pZ2[roof1.NumGeomPoints - 1 - p];
                        roof1.Z[p] = r1CX * roof1.X[p] + r1CY * roof1.Y[p] + r1CZ;
                    }
                }
                else
                {
                    //== no reversal required=
                    for (int p = 0; p < roof2.NumGeomPoints; p++)
                    {
                        roof2.X[p] = pX1[p];
                        roof2.Y[p] = pZ1[p];
                        roof2.Z[p] = r2CX * roof2.X[p] + r2CY * roof2.Y[p] + r2CZ;
                    }

                    for (int p = 0; p < roof1.NumGeomPoints; p++)
                    {
                        roof1.X[p] = pX2[p];
                        roof1.Y[p] = pZ2[p];
                        roof1.Z[p] = r1CX * roof1.X[p] + r1CY * roof1.Y[p] + r1CZ;
                    }
                }
            }
        }

        /// <summary>
        /// Tests whether segment 1-2 meets segment 3-4 and returns the meeting point through
        /// CrossX/CrossY. For example, (0,0)-(2,2) and (0,2)-(2,0) have slopes 1 and -1 and
        /// intercepts 0 and 2, so CrossX = (2-0)/(1+1) = 1, CrossY = 1, and the result is true.
        /// </summary>
        public static bool LinesCross(clsProjectManager PM,
          float[] Point1, float[] Point2, float[] Point3, float[] Point4,
          ref float CrossX, ref float CrossY)
        {
            float minX1, maxX1, minX2, maxX2, overMinX, overMaxX;

            //== given two sets of 2d coords in arrays (dim 2), 1 in and out of surface =
            //== we need to dig out the algebraic equations =
            //== and basically solve the simultaneous equations =
            //== equation is of form Y = a + bX =
            //== then we can make comparisons and get crossing point=

            float[] line1Eq = modPolygon.LineEquationFromPoints(Point1, Point2);
            // Each equation is [slope, intercept, flag], with y = slope*x + intercept and flag 1
            // marking a vertical line.
            float[] line2Eq = modPolygon.LineEquationFromPoints(Point3, Point4);

            // Two vertical segments, or two non-vertical ones with slopes within 0.001, are
            // treated as never crossing, even when they overlap.
            if (line1Eq[2] == 1 && line2Eq[2] == 1) return false; // are both vertical lines
            if (line1Eq[2] == 0 && line2Eq[2] == 0)
            {
                //== are both same slopes
                if (modMisc.IsWithin(0.001f, line1Eq[0], line2Eq[0])) return false;
            }
            if (line1Eq[2] == 1)
            {
                //== 1 is ONLY a vertical line=
                minX1 = Point1[0];
                maxX1 = Point1[0];
                minX2 = Math.Min(Point3[0], Point4[0]);
                maxX2 = Math.Max(Point3[0], Point4[0]);
                CrossX = Point1[0];
            }
            else if (line2Eq[2] == 1)
            {
                //== 2 is ONLY a vertical line=
                minX1 = Math.Min(Point1[0], Point2[0]);
                maxX1 = Math.Max(Point1[0], Point2[0]);
                minX2 = Point3[0];
                maxX2 = Point3[0];
                CrossX = Point3[0];
            }
            else
            {
                //== neither are vertical lines=
                minX1 = Math.Min(Point1[0], Point2[0]);
                maxX1 = Math.Max(Point1[0], Point2[0]);
                minX2 = Math.Min(Point3[0], Point4[0]);
                maxX2 = Math.Max(Point3[0], Point4[0]);
                // For two non-vertical lines, CrossX solves a1*x + b1 = a2*x + b2, giving x = (b2
                // - b1)/(a1 - a2).
                CrossX = (line2Eq[1] - line1Eq[1]) / (line1Eq[0] - line2Eq[0]);
            }

            // If the x ranges do not overlap, the lines cannot meet within both segments.
            if (maxX1 < minX2 || maxX2 < minX1) return false;
            //== establish overlapping boundary in X=
            overMinX = Math.Max(minX1, minX2);
            overMaxX = Math.Min(maxX1, maxX2);

            bool isWithin = false;
            // The 0.0001 margin lets a crossing at a segment end count. For a vertical line the
            // overlap range is a single x, which the exact-equality branch accepts.
            if (CrossX > overMinX && CrossX < overMaxX)
            {
                isWithin = true;
            }
            else if (CrossX + 0.0001 > overMinX && CrossX < overMaxX + 0.0001)
            {
                isWithin = true;
            }
            else if (line1Eq[2] == 1 || line2Eq[2] == 1)
            {
                if (CrossX == overMinX)
                {
                    isWithin = true;
                }
            }

            if (!isWithin) return false;

            //== work out Y from the line equation of a non vertical line=
            if (line1Eq[2] == 1)
            {
                // CrossY comes from whichever line is not vertical. At most one can be vertical at
                // this point.
                CrossY = CrossX * line2Eq[0] + line2Eq[1];
            }
            else
            {
                CrossY = CrossX * line1Eq[0] + line1Eq[1];
            }

            float minY1 = Math.Min(Point1[1], Point2[1]);
            float maxY1 = Math.Max(Point1[1], Point2[1]);
            float minY2 = Math.Min(Point3[1], Point4[1]);
            float maxY2 = Math.Max(Point3[1], Point4[1]);

            float intMinY = Math.Max(minY1, minY2);
            float intMaxY = Math.Min(maxY1, maxY2);
            // The y range check catches crossings of the infinite lines that fall outside a
            // vertical segment's extent.
            if (CrossY >= intMinY && CrossY <= intMaxY) return true;
            if (CrossY + 0.0001 >= intMinY && CrossY <= intMaxY + 0.0001) return true;
            return false;
        }

        /// <summary>
        /// Finds z = CX*x + CY*y + CN for the plane through the surface's first three vertices. The
        /// normal is the cross product of the two edge vectors from vertex 0, and the plane
        /// equation is then solved for z.
        /// </summary>
        public static void GetPlaneEq(clsINPSurface myRoof, ref float CX, ref float CY, ref float CN)
        {
            float X1 = myRoof.X[0];
            float X2 = myRoof.X[1];
            float X3 = myRoof.X[2];
            float Y1 = myRoof.Y[0];
            float Y2 = myRoof.Y[1];
            float Y3 = myRoof.Y[2];
            float Z1 = myRoof.Z[0];
            float Z2 = myRoof.Z[1];
            float Z3 = myRoof.Z[2];

            float v1x = X2 - X1;
            float v1y = Y2 - Y1;
            float v1z = Z2 - Z1;
            float v2x = X3 - X1;
            float v2y = Y3 - Y1;
            float v2z = Z3 - Z1;
            float vnx = v1y * v2z - v1z * v2y;
            float vny = v1z * v2x - v1x * v2z;
            float vnz = v1x * v2y - v1y * v2x;
            // Example: with points (0,0,0), (1,0,0) and (0,1,1), the normal is (0,-1,1), so CN =
            // 0, CX = 0 and CY = 1, which gives z = y.
            CN = -(vnx * X1 + vny * Y1 + vnz * Z1);
            CN = -(CN / vnz);
            CX = -(vnx / vnz);
            CY = -(vny / vnz);
        }

        /// <summary>
        /// Adds up the signed turn at each vertex, which is the change in heading from the incoming
        /// edge to the outgoing edge. A simple closed outline turns a total of plus or minus 360.
        /// The result is 1 for +360, 2 for -360, and 3 otherwise, or the run is stopped with an
        /// error when allowStop is true.
        /// </summary>
        public static int CheckWindingIsClockwise(clsProjectManager PM, float[,] myPts, bool allowStop)
        {
            float zAngle;
            float stepAng;
            int i;
            int uBND = myPts.GetUpperBound(1);
            float[] thisCoord = { 0, 0 };
            float[] nextCoord = { 0, 0 };
            float[] prevCoord = { 0, 0 };
            zAngle = 0;

            // The edges wrap around, so vertex 0 uses the last vertex as its previous point and
            // the last vertex uses vertex 0 as its next point.
            for (i = 0; i <= myPts.GetUpperBound(1); i++)
            {
                thisCoord[0] = myPts[0, i];
                thisCoord[1] = myPts[1, i];
                if (i == 0)
                {
                    prevCoord[0] = myPts[0, uBND];
                    prevCoord[1] = myPts[1, uBND];
                }
                else
                {
                    prevCoord[0] = myPts[0, i - 1];
                    prevCoord[1] = myPts[1, i - 1];
                }

                if (i == uBND)
                {
                    nextCoord[0] = myPts[0, 0];
                    nextCoord[1] = myPts[1, 0];
                }
                else
                {
                    nextCoord[0] = myPts[0, i + 1];
                    nextCoord[1] = myPts[1, i + 1];
                }

                stepAng = modPolygon.GetLineHeading(PM, thisCoord, nextCoord) - modPolygon.GetLineHeading(PM, prevCoord, thisCoord);
                // Each turn is brought into -180..180, so a heading change from 350 to 10 counts
                // as +20 and not -340.
                if (stepAng > 180)
                {
                    stepAng = stepAng - 360;
                }
                else if (stepAng < -180)
                {
                    stepAng = stepAng + 360;
                }

                zAngle += stepAng;
            }

            // For example, a rectangle turns 90 at each of its four corners, giving 360 and a
            // result of 1. The sign depends on GetLineHeading's angle convention.
            if (modMisc.Within1DP(zAngle, 360)) return 1;
            if (modMisc.Within1DP(zAngle, -360)) return 2;
            if (allowStop) modMisc.ErrorAndExit(PM, Strings.LBL_ErrorCalculatingRoomWallCoords, "1012");
            return 3;
        }

        /// <summary>
        /// Adds each defined floor's X/Y offset to the coordinates of the spaces on it. The offsets
        /// are added in place, so a second call would shift the spaces again.
        /// </summary>
        public static void AdjustSpacesForFloorXY(clsProjectManager PM)
        {
            int numFloors = PM.INP.Floors.Count;
            int numSpaces = PM.INP.Spaces.Count;

            if (numFloors <= 0)
            {
                return;
            }

            // When every floor offset is zero, the method returns without touching any space.
            bool foundDisplaced = false;
            for (int i = 0; i < numFloors; i++)
            {
                clsINPFloor floorRef = PM.INP.Floors[i];
                if (floorRef.XValue != 0 || floorRef.YValue != 0)
                {
                    foundDisplaced = true;
                    break;
                }
            }

            if (!foundDisplaced)
            {
                return;
            }

            for (int i = 0; i < numSpaces; i++)
            {
                clsINPSpace spaceRef = PM.INP.Spaces[i];

                if (spaceRef.ParentFloorIndex != -1)
                {
                    //== floors were actually defined=
                    clsINPFloor floorRef = PM.INP.Floors[spaceRef.ParentFloorIndex];

                    if (floorRef.XValue != 0 || floorRef.YValue != 0)
                    {
                        spaceRef.XCoord += floorRef.XValue;
                        spaceRef.YCoord += floorRef.YValue;
                    }
                }
                else
                {
                    // A space with ParentFloorIndex -1 has no floor to take an offset from. It is
                    // only reported and keeps its coordinates.
                    modMisc.DBGMSG("Only part of building has defined floors");
                }
            }
        }

        public static void ResolveFloorMultIssues(clsProjectManager PM)
        {
            int numSurfaces = PM.INP.Surfaces.Count;
            clsINPSurface surfRef;

            // This only runs when no floors are defined. In that case storey spacing has to come
            // from the spaces and plenums themselves.
            if (PM.INP.Floors.Count == 0)
            {
                int numSpaces;
                int j;
                clsINPSpace spaceRef;
                clsINPSpace plenumRef;
                for (int i = 0; i < numSurfaces; i++)
                {
                    surfRef = PM.INP.Surfaces[i];
                    if (surfRef.SType != modEnums.SurfaceType.InteriorWall) continue;
                    if (surfRef.IntWallType != modEnums.IntWallType.Standard &&
                        surfRef.IntWallType != modEnums.IntWallType.Air &&
                        surfRef.IntWallType != modEnums.IntWallType.Unspecified) continue;

                    // Only ceilings (tilt 0) of standard, air or unspecified interior surfaces
                    // that link into a plenum are paired.
                    if (surfRef.Tilt != 0) continue;
                    if (!surfRef.LinkSpace(PM).IsPlenum) continue;

                    plenumRef = surfRef.LinkSpace(PM);
                    spaceRef = surfRef.ParentSpace(PM);
                    plenumRef.FloorMultiplier = spaceRef.FloorMultiplier;
                    // A space's height is taken as Volume/Area. For example, a space of 300/100 =
                    // 3 under a plenum of 50/100 = 0.5 gives both a TotalFloorHeight of 3.5, and
                    // the plenum takes the space's multiplier.
                    spaceRef.TotalFloorHeight = spaceRef.Volume / spaceRef.Area + plenumRef.Volume / plenumRef.Area;
                    plenumRef.TotalFloorHeight = spaceRef.TotalFloorHeight;
                }

                numSpaces = PM.INP.Spaces.Count;
                for (j = 0; j < numSpaces; j++)
                {
                    spaceRef = PM.INP.Spaces[j];
                    // Other multiplied spaces without a height get their own Volume/Area, so
                    // storey copies have a spacing to use.
                    if (spaceRef.FloorMultiplier < 2) continue;

                    if (spaceRef.TotalFloorHeight != 0) continue;

                    spaceRef.TotalFloorHeight = spaceRef.Volume / spaceRef.Area;
                }
            }
        }

        /// <summary>
        /// Builds the 3D vertex lists for each surface. Surfaces that use a polygon are traced
        /// vertex by vertex from the polygon. The others become a four-point rectangle from Width
        /// and Height. Points are appended to X, Y and Z, not reset, so a second call would add a
        /// second set.
        /// </summary>
        public static void CalculateSurfaceCoordinates(clsProjectManager PM)
        {
            clsINPPolygon polyRef;
            float myAzimuth, rotAzimuth;
            float prevX = 0, prevY = 0;

            int numSurfaces = PM.INP.Surfaces.Count;
            for (int zNum = 0; zNum < numSurfaces; zNum++)
            {
                clsINPSurface sRef = PM.INP.Surfaces[zNum];
                clsINPSpace spaceA = sRef.ParentSpace(PM);
                float myTilt = sRef.Tilt;

                // Polygon tracing applies to every non-vertical polygon surface and to vertical
                // ones that name their own polygon. Other vertical walls fall through to the
                // rectangle code.
                if (sRef.UsePolygon && (myTilt != 90 || !string.IsNullOrEmpty(sRef.PolygonName)))
                {
                    //== tilted or sloping surface that uses polygon=
                    //== walls on sides are found from difference in sequential points, so they are horizontal,=
                    //== but first point of wall has z of top of the surface=

                    myAzimuth = sRef.Azimuth + spaceA.BaseAzimuth;
                    // Surfaces with file-given XY, other than floors, are turned a further 180
                    // degrees.
                    if (sRef.FileDefinedXY && myTilt != 180) myAzimuth = myAzimuth + 180;

                    polyRef = PM.INP.Polygons[sRef.PolygonIndex];

                    // A floor with no polygon of its own traces a reversed copy of the polygon at
                    // PolygonIndex.
                    if (myTilt == 180 && string.IsNullOrEmpty(sRef.PolygonName))
                    {
                        //== if we need the copy of the polygon for coords then copy=
                        polyRef = modPolygon.ReverseCopyPolygon(polyRef);
                    }

                    int numVertices = polyRef.Vertices.Count;
                    sRef.NumGeomPoints = numVertices;

                    //== x and y of first point are relative to parent space=
                    rotAzimuth = myAzimuth;
                    float myPtForX = spaceA.XCoord;
                    float myPtForY = spaceA.YCoord;
                    // The operator && binds tighter than ||. The offset-and-first-vertex placement
                    // is used for tilt 0, and for tilt 90 only when XY is not file-defined or the
                    // polygon has 4 vertices.
                    if (myTilt == 0 || myTilt == 90 && (!sRef.FileDefinedXY || polyRef.Vertices.Count == 4))
                    {
                        myPtForX += sRef.XCoord;
                        myPtForY += sRef.YCoord;
                        prevX = polyRef.Vertices[0].X;
                        prevY = polyRef.Vertices[0].Y;
                    }
                    else if (myTilt == 180)
                    {
                        if (string.IsNullOrEmpty(sRef.PolygonName))
                        {
                            myPtForX += sRef.XCoord;
                            myPtForY += sRef.YCoord;
                            prevX = polyRef.Vertices[0].X;
                            prevY = polyRef.Vertices[0].Y;
                        }
                        else
                        {
                            // A floor with its own polygon is laid out in its own azimuth. Its
                            // offset is rotated by the space's base azimuth, and its x values are
                            // negated to mirror it.
                            rotAzimuth = sRef.Azimuth;
                            myPtForX += sRef.XCoord * modMisc.DegCos(spaceA.BaseAzimuth) + sRef.YCoord * modMisc.DegSin(spaceA.BaseAzimuth);
                            myPtForY += -sRef.XCoord * modMisc.DegSin(spaceA.BaseAzimuth) + sRef.YCoord * modMisc.DegCos(spaceA.BaseAzimuth);
                            prevX = -polyRef.Vertices[0].X;
                            prevY = polyRef.Vertices[0].Y;
                        }
                    }
                    else
                    {
                        // Any remaining case starts at the surface's own X/Y offset, rotated by
                        // the space's base azimuth.
                        rotAzimuth = spaceA.BaseAzimuth;
                        prevX = sRef.XCoord;
                        prevY = sRef.YCoord;
                    }

                    // The first point is the start point rotated by rotAzimuth and placed relative
                    // to the space origin.
                    sRef.X.Add(myPtForX + prevX * modMisc.DegCos(rotAzimuth) + prevY * modMisc.DegSin(rotAzimuth));
                    sRef.Y.Add(myPtForY - prevX * modMisc.DegSin(rotAzimuth) + prevY * modMisc.DegCos(rotAzimuth));
                    // TasAltitude is mid-height for sloped and vertical surfaces, so the first
                    // point sits half a Height below it.
                    sRef.Z.Add(sRef.TasAltitude - sRef.Height / 2);

                    //== x  and Y are found as distance from prev one=
                    for (int i = 1; i < numVertices; i++)
                    {
                        // Each later point adds the polygon's edge step. The in-plane y step is
                        // shortened by cos(tilt) in plan and lifted by sin(tilt) in Z.
                        prevX = polyRef.Vertices[i].X - polyRef.Vertices[i - 1].X;
                        prevY = polyRef.Vertices[i].Y - polyRef.Vertices[i - 1].Y;

                        if (myTilt == 180 && !string.IsNullOrEmpty(sRef.PolygonName))
                        {
                            prevX = -prevX;
                        }

                        if (myTilt == 180)
                        {
                            prevY = -prevY;
                        }

                        // For tilt 0, cos is 1 and sin is 0, so the polygon is laid flat at the
                        // first point's Z. For tilt 180 the sign flips applied just above mirror
                        // it.
                        sRef.X.Add(sRef.X[i - 1] + prevX * modMisc.DegCos(myAzimuth) + prevY * modMisc.DegSin(myAzimuth) * modMisc.DegCos(myTilt));
                        sRef.Y.Add(sRef.Y[i - 1] - prevX * modMisc.DegSin(myAzimuth) + prevY * modMisc.DegCos(myAzimuth) * modMisc.DegCos(myTilt));
                        sRef.Z.Add(sRef.Z[i - 1] + prevY * modMisc.DegSin(myTilt));
                    }

                    continue;
                }
                else if (myTilt == 90)
                {
                    // Vertical walls without a polygon use their Azimuth unchanged. Other surfaces
                    // add the space's base azimuth.
                    myAzimuth = sRef.Azimuth;
                }
                else
                {
                    myAzimuth = sRef.Azimuth + spaceA.BaseAzimuth;
                }

                rotAzimuth = spaceA.BaseAzimuth;
                // A surface without both a positive Width and a positive Height gets no points
                // here.
                if (sRef.Width > 0 && sRef.Height > 0)
                {
                    sRef.NumGeomPoints = 4;
                    sRef.X.Add(spaceA.XCoord + sRef.XCoord * modMisc.DegCos(rotAzimuth) + sRef.YCoord * modMisc.DegSin(rotAzimuth));
                    sRef.X.Add(sRef.X[0] - sRef.Width * modMisc.DegCos(myAzimuth));
                    sRef.X.Add(sRef.X[1] - sRef.Height * modMisc.DegCos(myTilt) * modMisc.DegSin(myAzimuth));
                    sRef.X.Add(sRef.X[2] + sRef.Width * modMisc.DegCos(myAzimuth));
                    sRef.Y.Add(spaceA.YCoord - sRef.XCoord * modMisc.DegSin(rotAzimuth) + sRef.YCoord * modMisc.DegCos(rotAzimuth));
                    sRef.Y.Add(sRef.Y[0] + sRef.Width * modMisc.DegSin(myAzimuth));
                    sRef.Y.Add(sRef.Y[1] - sRef.Height * modMisc.DegCos(myTilt) * modMisc.DegCos(myAzimuth));
                    sRef.Y.Add(sRef.Y[2] - sRef.Width * modMisc.DegSin(myAzimuth));
                    // Example: a vertical wall with Width 5, Height 3, azimuth 0, at the origin
                    // gives X = 0, -5, -5, 0, Y = 0, 0, 0, 0 and Z = Tas-1.5, Tas-1.5, Tas+1.5,
                    // Tas+1.5.
                    sRef.Z.Add(sRef.TasAltitude - sRef.Height * modMisc.DegSin(myTilt) * 0.5f);
                    sRef.Z.Add(sRef.Z[0]);
                    sRef.Z.Add(sRef.TasAltitude + sRef.Height * modMisc.DegSin(myTilt) * 0.5f);
                    sRef.Z.Add(sRef.Z[2]);
                }
            }
        }

        /// <summary>
        /// Places each window's four plan corners and its bottom and top Z on its parent surface.
        /// It repeats the surface's rectangle start point and azimuth rules and then steps in from
        /// that corner. The local names do not match their axes: link1Y holds an x value and link2X
        /// holds a y value.
        /// </summary>
        public static void CalculateWindowCoordinates(clsProjectManager PM)
        {
            float myAzimuth, rotAzimuth;
            float link1X, link1Y, link2X, link2Y, link3X, link3Y, link4X, link4Y, link5X, link5Y, link6X, link7X, link8X, myZ;

            int numWin = PM.INP.Windows.Count;
            for (int zNum = 0; zNum < numWin; zNum++)
            {
                clsINPWindow wRef = PM.INP.Windows[zNum];
                clsINPSurface sRef = wRef.ParentSurface(PM);
                clsINPSpace spaceA = wRef.ParentSpace(PM);

                if (sRef.Tilt == 90)
                {
                    myAzimuth = sRef.Azimuth;
                }
                else
                {
                    myAzimuth = sRef.Azimuth + spaceA.BaseAzimuth;
                }

                // Flat roofs are turned 180 degrees when placing windows.
                if (sRef.Tilt == 0) myAzimuth += 180;

                float tilt = sRef.Tilt;
                rotAzimuth = spaceA.BaseAzimuth;
                // link1X/link2Y are the parent's first corner, the same values as the rectangle
                // X[0]/Y[0]. link1Y/link2X are one surface width along, matching X[1]/Y[1].
                link1X = spaceA.XCoord + sRef.XCoord * modMisc.DegCos(rotAzimuth) + sRef.YCoord * modMisc.DegSin(rotAzimuth);
                link2Y = spaceA.YCoord + sRef.YCoord * modMisc.DegCos(rotAzimuth) - sRef.XCoord * modMisc.DegSin(rotAzimuth);
                link1Y = link1X - sRef.Width * modMisc.DegCos(myAzimuth);
                link2X = link2Y + sRef.Width * modMisc.DegSin(myAzimuth);

                if (sRef.Tilt == 0)
                {
                    // On a flat roof the window origin steps straight out by its XCoord along the
                    // azimuth and by its YCoord across.
                    link3X = link1X - wRef.XCoord * modMisc.DegCos(myAzimuth) - wRef.YCoord * modMisc.DegSin(myAzimuth) * modMisc.DegCos(tilt);
                    link3Y = link2Y + wRef.XCoord * modMisc.DegSin(myAzimuth) - wRef.YCoord * modMisc.DegCos(tilt) * modMisc.DegCos(myAzimuth);
                    myZ = sRef.TasAltitude;
                }
                else
                {
                    // An interior window with no size fills its whole parent surface. The parent's
                    // Width and Height are written into the window, and its bottom is placed at
                    // the surface's base.
                    if (sRef.SType == modEnums.SurfaceType.InteriorWall && wRef.Width == 0 && wRef.Height == 0)
                    {
                        link3X = link1X;
                        link3Y = link2Y;
                        wRef.Width = sRef.Width;
                        wRef.Height = sRef.Height;
                        myZ = sRef.TasAltitude - sRef.Height / 2 * modMisc.DegSin(tilt);
                    }
                    else
                    {
                        // Otherwise the origin is interpolated along the surface's bottom edge by
                        // XCoord/Width and moved up the slope by YCoord. For example, on a
                        // vertical wall with TasAltitude 1.5 and Height 3, a window with YCoord 1
                        // gets myZ = 1.5 + (1 - 1.5) = 1.0.
                        link3X = link1X + wRef.XCoord / sRef.Width * (link1Y - link1X) - wRef.YCoord * modMisc.DegCos(tilt) * modMisc.DegSin(myAzimuth);
                        link3Y = link2Y + wRef.XCoord / sRef.Width * (link2X - link2Y) - wRef.YCoord * modMisc.DegCos(tilt) * modMisc.DegCos(myAzimuth);
                        myZ = sRef.TasAltitude + (wRef.YCoord - sRef.Height / 2) * modMisc.DegSin(tilt);
                    }
                }

                // The corners are ordered as: index 1 at the origin, index 0 one window width
                // along, index 3 up the slope from index 0, and index 2 back by the width.
                link4X = link3X - wRef.Width * modMisc.DegCos(myAzimuth);
                link5X = link4X - wRef.Height * modMisc.DegCos(tilt) * modMisc.DegSin(myAzimuth);
                link6X = link5X + wRef.Width * modMisc.DegCos(myAzimuth);

                link7X = link3Y + wRef.Width * modMisc.DegSin(myAzimuth);
                link8X = link7X - wRef.Height * modMisc.DegCos(tilt) * modMisc.DegCos(myAzimuth);
                link5Y = link8X - wRef.Width * modMisc.DegSin(myAzimuth);

                link4Y = myZ + wRef.Height * modMisc.DegSin(tilt);

                wRef.X[0] = link4X;
                wRef.X[1] = link3X;
                wRef.X[2] = link6X;
                wRef.X[3] = link5X;

                wRef.Y[0] = link7X;
                wRef.Y[1] = link3Y;
                wRef.Y[2] = link5Y;
                wRef.Y[3] = link8X;

                wRef.Z[0] = myZ;
                wRef.Z[1] = link4Y;
            }
        }

        /// <summary>
        /// Sets BuildingHeight to the span from the lowest to the highest surface Z. Flat surfaces
        /// contribute only their first Z, and sloped and vertical ones contribute their full range.
        /// If no surface has Z points, the sentinels remain and the result is -20000.
        /// </summary>
        public static void CalculateBuildingHeight(clsProjectManager PM)
        {
            int numFloors = PM.INP.Floors.Count;

            float lowestZ = 10000.0F;
            float highestZ = -10000.0F;


            int numSurfaces = PM.INP.Surfaces.Count;
            for (int s = 0; s < numSurfaces; s++)
            {
                clsINPSurface surfRef = PM.INP.Surfaces[s];
                // Surfaces with no points, such as rectangles without size or dummy floors, are
                // skipped.
                if (surfRef.Z.Count == 0) continue;

                float highestPt;
                float lowestPt;
                if (surfRef.Tilt == 0 || surfRef.Tilt == 180)
                {
                    lowestPt = surfRef.Z[0];
                    highestPt = surfRef.Z[0];
                }
                else
                {
                    int uBND = surfRef.NumGeomPoints;

                    highestPt = -10000.0F;
                    lowestPt = 10000.0F;
                    for (int i = 0; i < uBND; i++)
                    {
                        float myZ = surfRef.Z[i];
                        if (myZ > highestPt)
                        {
                            highestPt = myZ;
                        }

                        if (myZ < lowestPt)
                        {
                            lowestPt = myZ;
                        }
                    }
                }

                clsINPSpace spaceA = surfRef.ParentSpace(PM);

                // The top of a multiplied space is raised by the storeys above it. For example, a
                // top at 3 with FloorMultiplier 4 and TotalFloorHeight 3.5 gives 3 + 3*3.5 = 13.5.
                // The space multiplier takes precedence over the floor multiplier.
                if (spaceA.FloorMultiplier > 1)
                {
                    highestPt = highestPt + (spaceA.FloorMultiplier - 1) * spaceA.TotalFloorHeight;
                }
                else if (numFloors > 0)
                {
                    clsINPFloor floorA = PM.INP.Floors[spaceA.ParentFloorIndex];
                    if (floorA.Multiplier > 1)
                    {
                        highestPt = highestPt + (floorA.Multiplier - 1) * floorA.FloorHeight;
                    }
                }

                if (highestPt > highestZ)
                {
                    highestZ = highestPt;
                }

                if (lowestPt < lowestZ)
                {
                    lowestZ = lowestPt;
                }
            }

            PM.INP.BuildingHeight = highestZ - lowestZ;
        }

        /// <summary>
        /// Only interior surfaces that carry a link name are resolved. Other surfaces keep their
        /// current LinkSpaceIndex.
        /// </summary>
        public static void LinksNamesToIndices(clsProjectManager PM)
        {
            int numSurfaces = PM.INP.Surfaces.Count;
            for (int i = 0; i < numSurfaces; i++)
            {
                clsINPSurface sRef = PM.INP.Surfaces[i];
                if (sRef.SType != modEnums.SurfaceType.InteriorWall) continue;
                if (string.IsNullOrEmpty(sRef.LinkSpaceName)) continue;

                sRef.LinkSpaceIndex = modData.SpaceIndexFromName(PM, sRef.LinkSpaceName);
            }
        }

        /// <summary>
        /// An Area of -1 marks a surface whose area was not given, so only those surfaces are
        /// worked out here.
        /// </summary>
        public static void CalculateSurfaceAreas(clsProjectManager PM)
        {
            //=== there may be some surfaces entered without areas and heights but as polygons=
            int numSurfaces = PM.INP.Surfaces.Count;
            for (int zNum = 0; zNum < numSurfaces; zNum++)
            {
                if (PM.INP.Surfaces[zNum].Area == -1)
                {
                    SurfaceAreaFromIndex(PM, zNum);
                }
            }
        }

        /// <summary>
        /// The rules are tried in order: a named polygon uses its PlanArea, and a vertical surface
        /// uses Height*Width. A horizontal surface that uses a polygon takes its parent space's
        /// Area, and that parent must also use a polygon or the run stops. Other horizontal
        /// surfaces use Height*Width.
        /// </summary>
        public static void SurfaceAreaFromIndex(clsProjectManager PM, int myIndex)
        {
            clsINPSurface sRef = PM.INP.Surfaces[myIndex];

            if (!string.IsNullOrEmpty(sRef.PolygonName))
            {
                clsINPPolygon polyRef = PM.INP.Polygons[sRef.PolygonIndex];
                sRef.Area = polyRef.PlanArea;
            }
            else if (sRef.Tilt == 90)
            {
                sRef.Area = sRef.Height * sRef.Width;
            }
            else if (sRef.Tilt == 180 || sRef.Tilt == 0)
            {
                if (sRef.UsePolygon)
                {
                    if (sRef.ParentSpace(PM).UsePolygon)
                    {
                        sRef.Area = sRef.ParentSpace(PM).Area;
                    }
                    else
                    {
                        modMisc.ErrorAndExit(PM, Strings.FMT_SurfacePolygonParentNot, sRef.Name, "1013");
                    }
                }
                else
                {
                    sRef.Area = sRef.Height * sRef.Width;
                }
            }
            else
            {
                //== check if no height or width given=
                if (sRef.Width == 0 && sRef.Height == 0)
                {
                    // A sloped surface with both sides zero stops the run. With only one side zero
                    // it gets an area of 0.
                    modMisc.ErrorAndExit(PM, Strings.FMT_FailedToAnalyseAreaForSurface, sRef.Name, "1014");
                }

                sRef.Area = sRef.Width * sRef.Height;
            }
        }

        /// <summary>
        /// Only windows whose TotalArea is still 0 are sized here.
        /// </summary>
        public static void CalculateWindowAreas(clsProjectManager PM)
        {
            for (int zNum = 0; zNum < PM.INP.Windows.Count; zNum++)
            {
                if (PM.INP.Windows[zNum].TotalArea == 0)
                {
                    WindowAreasFromIndex(PM, zNum);
                }
            }
        }

        public static void WindowAreasFromIndex(clsProjectManager PM, int myIndex)
        {
            clsINPWindow wRef = PM.INP.Windows[myIndex];

            if (wRef.Width <= 0 || wRef.Height <= 0)
            {
                modMisc.ErrorAndExit(PM, Strings.FMT_WindowHasNoSurfaceArea, wRef.Name, "1015");
            }

            // The frame runs on all four sides. For example, a 1.2 by 1.5 window with a 0.1 frame
            // gives TotalArea 1.8 and PaneArea 1.0*1.3 = 1.3.
            float paneWidth = wRef.Width - 2 * wRef.FrameWidth;
            float paneHeight = wRef.Height - 2 * wRef.FrameWidth;
            if (paneWidth <= 0 || paneHeight <= 0)
            {
                modMisc.ErrorAndExit(PM, Strings.FMT_FrameDimensionsTooLarge, wRef.Name, "1016");
            }

            wRef.TotalArea = wRef.Width * wRef.Height;
            wRef.PaneArea = paneWidth * paneHeight;
        }

        /// <summary>
        /// Each window's TotalArea is subtracted from its parent surface's Area. The windows are
        /// taken in list order, so the window that first takes the area below zero is the one named
        /// in the error.
        /// </summary>
        public static void RemoveWindowsFromSurfaceAreas(clsProjectManager PM)
        {
            int numWin = PM.INP.Windows.Count;

            for (int zNum = 0; zNum < numWin; zNum++)
            {
                clsINPWindow winRef = PM.INP.Windows[zNum];
                clsINPSurface surfRef = PM.INP.Surfaces[winRef.ParentSurfaceIndex];
                surfRef.Area = surfRef.Area - winRef.TotalArea;
                if (surfRef.Area < 0)
                {
                    if (winRef.IsDoor)
                    {
                        modMisc.ErrorAndExit(PM, Strings.FMT_AreaOfDoorTooLarge, winRef.Name, "1017");
                    }
                    else
                    {
                        modMisc.ErrorAndExit(PM, Strings.FMT_AreaOfWindowTooLarge, winRef.Name, "1018");
                    }
                }
            }
        }

        /// <summary>
        /// Sets TasAltitude for each surface. Walls get their mid-height, floors get their base
        /// level, ceilings get the top of the space, and other sloped surfaces get their
        /// mid-height. When floors are defined, the value includes the floor's ZValue.
        /// </summary>
        public static void CalculateSurfaceTasAltitudes(clsProjectManager PM)
        {
            clsINPSurface surfRef;
            clsINPSpace spaceRef;
            clsINPFloor floorRef = null;
            int numFloors = PM.INP.Floors.Count;
            int numSurfaces = PM.INP.Surfaces.Count;


            for (int s = 0; s < numSurfaces; s++)
            {
                surfRef = PM.INP.Surfaces[s];
                spaceRef = surfRef.ParentSpace(PM);
                if (numFloors > 0)
                {
                    floorRef = PM.INP.Floors[spaceRef.ParentFloorIndex];
                }

                if (surfRef.Tilt == 90)
                {
                    if (numFloors > 0)
                    {
                        // Example: a floor at ZValue 10 with space and surface Z of 0 and a wall
                        // Height of 3 gives 10 + 3/2 = 11.5.
                        surfRef.TasAltitude = floorRef.ZValue + spaceRef.ZCoord + surfRef.ZCoord + surfRef.Height / 2;
                    }
                    else
                    {
                        surfRef.TasAltitude = spaceRef.ZCoord + surfRef.ZCoord + surfRef.Height / 2;
                    }
                }
                else if (surfRef.Tilt == 180)
                {
                    // A floor with a non-zero file-given Z uses that Z directly. Otherwise it sits
                    // at the floor level plus the space's Z.
                    if (numFloors > 0)
                    {
                        if (surfRef.FileDefinedZ && surfRef.ZCoord != 0)
                        {
                            surfRef.TasAltitude = surfRef.ZCoord;
                        }
                        else
                        {
                            surfRef.TasAltitude = floorRef.ZValue + spaceRef.ZCoord;
                        }
                    }
                    else
                    {
                        surfRef.TasAltitude = spaceRef.ZCoord + surfRef.ZCoord;
                    }
                }
                else if (surfRef.Tilt == 0)
                {
                    if (numFloors > 0)
                    {
                        // With floors defined, the ceiling rules are tried in order: the space
                        // height, then the file Z, then the floor's ZValue plus surface Z when the
                        // floor's SpaceHeight is 0, and finally the floor's ZValue plus its
                        // SpaceHeight.
                        if (spaceRef.Height > 0)
                        {
                            //== plenums may have zero height, which means plenum zcoord is not where ceiling will be - so=
                            //== we go from the bottom as the only feasible way=
                            surfRef.TasAltitude = floorRef.ZValue + spaceRef.ZCoord + spaceRef.Height;
                        }
                        else if (surfRef.FileDefinedZ)
                        {
                            //== surfaces defined at z coord rather than stating the height=
                            surfRef.TasAltitude = surfRef.ZCoord;
                        }
                        else if (floorRef.SpaceHeight == 0)
                        {
                            surfRef.TasAltitude = floorRef.ZValue + surfRef.ZCoord;
                        }
                        else
                        {
                            surfRef.TasAltitude = floorRef.ZValue + floorRef.SpaceHeight;
                        }
                    }
                    else
                    {
                        surfRef.TasAltitude = spaceRef.ZCoord + surfRef.ZCoord + spaceRef.Height;
                    }
                }
                else
                {
                    // For sloped rectangles, Height is measured along the slope, so the mid rise
                    // is Height/2*sin(tilt). For example, tilt 30 and Height 4 give a rise of 1.
                    // Polygon-based sloped surfaces use Height/2 directly.
                    if (numFloors > 0)
                    {
                        if (surfRef.UsePolygon)
                        {
                            surfRef.TasAltitude = floorRef.ZValue + spaceRef.ZCoord + surfRef.Height / 2;
                        }
                        else
                        {
                            //== sloping surfaces: mid height is sin of tilt*height/2 (distance along hypotenuse)=
                            surfRef.TasAltitude = floorRef.ZValue + spaceRef.ZCoord + surfRef.Height / 2 * modMisc.DegSin(surfRef.Tilt);
                        }
                    }
                    else if (surfRef.UsePolygon)
                    {
                        surfRef.TasAltitude = spaceRef.ZCoord + surfRef.ZCoord + surfRef.Height / 2;
                    }
                    else
                    {
                        //== as above=
                        surfRef.TasAltitude = spaceRef.ZCoord + surfRef.ZCoord + surfRef.Height / 2 * modMisc.DegSin(surfRef.Tilt);
                    }
                }
            }
        }

        /// <summary>
        /// Merges pairs of surfaces that describe the same element twice. The first loop handles
        /// interior horizontal surfaces from opposite sides of the same link. The second handles
        /// opposite-facing adiabatic surfaces of the same space. In both loops the first surface
        /// takes a merged construction and the second is deleted.
        /// </summary>
        public static void RemoveDuplicateSurfaces(clsProjectManager PM)
        {
            //== takes horizontal interior surfaces with the same areas that are two sides of the same link=
            //== and merges them into one surface with a merged construction=
            //== also merges opposite adiabatic surfaces of the same space with the same areas=
            int numSurfaces = PM.INP.Surfaces.Count;

            for (int start = 0; start < numSurfaces - 1; start++)
            {
                clsINPSurface sRef1 = PM.INP.Surfaces[start];
                if (sRef1.SType != modEnums.SurfaceType.InteriorWall) continue;
                if (sRef1.Tilt != 0 && sRef1.Tilt != 180) continue;

                for (int numCheck1 = start + 1; numCheck1 < numSurfaces; numCheck1++)
                {
                    clsINPSurface sRef2 = PM.INP.Surfaces[numCheck1];
                    if (sRef2.SType != modEnums.SurfaceType.InteriorWall) continue;
                    if (sRef2.Tilt != 0 && sRef2.Tilt != 180) continue;

                    // The second surface must link back into the first surface's parent space,
                    // with the opposite flat tilt (0 against 180) and exactly equal Area.
                    if (sRef2.LinkSpaceIndex != sRef1.ParentSpaceIndex) continue;
                    // Tilts 0 and 180 are the only pair that satisfy 180 - t2 = t1 once both are
                    // known to be horizontal.
                    if (180 - sRef2.Tilt != sRef1.Tilt) continue;
                    if (sRef1.Area != sRef2.Area) continue;

                    //== match found=
                    ProcessMergedLayer(PM, ref sRef1, sRef2);
                    PM.INP.DeleteSurface(numCheck1);
                    numSurfaces -= 1;
                }
            }


            // numSurfaces has already been reduced by the first loop's deletions.
            for (int start = 0; start < numSurfaces - 1; start++)
            {
                clsINPSurface sRef1 = PM.INP.Surfaces[start];
                if (!sRef1.IsAdiabatic()) continue;

                for (int numCheck = start + 1; numCheck < numSurfaces; numCheck++)
                {
                    clsINPSurface sRef2 = PM.INP.Surfaces[numCheck];
                    if (!sRef2.IsAdiabatic()) continue;

                    if (sRef1.ParentSpaceIndex != sRef2.ParentSpaceIndex) continue;
                    // Two walls (tilt 90 each) pass this test, so for walls the opposite-azimuth
                    // check below is what decides.
                    if (180 - sRef2.Tilt != sRef1.Tilt) continue;
                    if (sRef1.Area != sRef2.Area) continue;

                    //== surfaces must face opposite ways=
                    if (sRef1.Azimuth - sRef2.Azimuth != 180 && sRef2.Azimuth - sRef1.Azimuth != 180) continue;

                    //== match found=
                    ProcessMergedLayer(PM, ref sRef1, sRef2);
                    // The kept surface is marked AdjiabaticMerged so it is not mistaken for a
                    // plain adiabatic surface.
                    sRef1.IntWallType = modEnums.IntWallType.AdiabaticMerged;
                    PM.INP.DeleteSurface(numCheck);
                    numSurfaces -= 1;
                }
            }
        }

        /// <summary>
        /// Gives mySurf a construction whose layer stacks the other surface's materials in reverse,
        /// followed by mySurf's own materials in order. For example, other [A,B] and mine [C,D]
        /// give [B,A,C,D]. An existing layer with the same name and material count is reused, along
        /// with a construction that points at it.
        /// </summary>
        public static void ProcessMergedLayer(clsProjectManager PM, ref clsINPSurface mySurf, clsINPSurface otherSurf)
        {
            int cNum = modConstructions.ConstructionIndexFromName(PM, mySurf.ConstructionName);
            clsINPConstruction consMine = PM.INP.Constructions[cNum];
            cNum = modConstructions.ConstructionIndexFromName(PM, otherSurf.ConstructionName);
            clsINPConstruction consYours = PM.INP.Constructions[cNum];
            // Only layer-based constructions can be stacked. Otherwise the pair is logged and
            // mySurf keeps its construction.
            if (consMine.ConsType != modEnums.ConstructionType.Layers || consYours.ConsType != modEnums.ConstructionType.Layers)
            {
                modMisc.AddCommentToLogFile(PM, Strings.FMT_FailedToMergeConstrDuplSurf, mySurf.Name, otherSurf.Name);
                return;
            }

            clsINPLayer newLay = new clsINPLayer();
            clsINPConstruction newCons = null;
            cNum = modConstructions.LayerIndexFromName(PM, consMine.LayersName);
            clsINPLayer lMine = PM.INP.Layers[cNum];
            cNum = modConstructions.LayerIndexFromName(PM, consYours.LayersName);
            clsINPLayer lYours = PM.INP.Layers[cNum];
            int numMats = lYours.MaterialName.Count;
            cNum = numMats - 1;
            for (int i = cNum; i >= 0; i += -1)
            {
                newLay.MaterialName.Add(lYours.MaterialName[i]);
                newLay.Thicknesses.Add(lYours.Thicknesses[i]);
            }

            numMats = lMine.MaterialName.Count;
            for (cNum = 0; cNum < numMats; cNum++)
            {
                newLay.MaterialName.Add(lMine.MaterialName[cNum]);
                newLay.Thicknesses.Add(lMine.Thicknesses[cNum]);
            }

            newLay.Name = modMisc.FmtStr(Strings.FMT_AndMergedLayer, lMine.Name, lYours.Name);

            // A duplicate is a layer with the same merged name and the same material count. Such a
            // layer is not added again.
            numMats = PM.INP.Layers.Count;
            bool nameIsDupl = false;
            for (cNum = 0; cNum < numMats; cNum++)
            {
                lYours = PM.INP.Layers[cNum];
                if (newLay.Name == lYours.Name && newLay.MaterialName.Count == lYours.MaterialName.Count)
                {
                    nameIsDupl = true;
                    break;
                }
            }

            if (!nameIsDupl)
            {
                PM.INP.Layers.Add(newLay);
            }

            // A matching construction is only looked for when the layer already existed. A new
            // layer always gets a new construction.
            numMats = PM.INP.Constructions.Count;
            if (nameIsDupl)
            {
                nameIsDupl = false;
                for (cNum = 0; cNum < numMats; cNum++)
                {
                    newCons = PM.INP.Constructions[cNum];
                    if (newCons.LayersName == newLay.Name)
                    {
                        nameIsDupl = true;
                        break;
                    }
                }
            }

            if (!nameIsDupl)
            {
                newCons = new clsINPConstruction();
                newCons.LayersName = newLay.Name;
                newCons.ConsType = modEnums.ConstructionType.Layers;
                newCons.Name = modMisc.FmtStr(Strings.FMT_AndMergedConstruction, consMine.Name, consYours.Name);
                newCons.Absorptance = consYours.Absorptance;
                PM.INP.Constructions.Add(newCons);
            }

            // newCons is either the reused construction or the one just created, so mySurf always
            // ends up with the merged name.
            mySurf.ConstructionName = newCons.Name;
        }

        /// <summary>
        /// Appends storey copies 2..n of each original space, each with a fresh GUID. Each GUID is
        /// also appended to the original's SubGUIDS, so SubGUIDS[j-2] is storey j. numSpaces is
        /// read once, so the copies are not multiplied again.
        /// </summary>
        public static void CreateMultipleSpaces(clsProjectManager PM)
        {
            //== go thru spaces and find any multipliers
            int numSpaces = PM.INP.Spaces.Count;
            for (int zNum = 0; zNum < numSpaces; zNum++)
            {
                clsINPSpace sRef = PM.INP.Spaces[zNum];

                int numSpaceMult;
                // The same precedence as CreateMultipleSurfaces applies: the floor's Multiplier
                // when more than one floor exists, otherwise the space's FloorMultiplier.
                if (PM.INP.Floors.Count > 1)
                {
                    numSpaceMult = PM.INP.Floors[sRef.ParentFloorIndex].Multiplier;
                }
                else
                {
                    numSpaceMult = sRef.FloorMultiplier;
                }

                //== start at 2=
                for (int j = 2; j <= numSpaceMult; j++)
                {
                    clsINPSpace newSpace = new clsINPSpace();
                    newSpace.Name = modMisc.FmtStr(Strings.FMT_SpaceNoX, sRef.Name, Convert.ToString(j));
                    // Name is set before CopyInfo. Whether CopyInfo replaces it depends on that
                    // method.
                    newSpace.CopyInfo(sRef);

                    //== new options for guids and subguids=
                    newSpace.GUID = Guid.NewGuid().ToString();
                    // The GUID must be set on the copy before it is recorded, because
                    // CreateMultipleSurfaces looks up copies by these exact strings.
                    sRef.SubGUIDS.Add(newSpace.GUID);
                    PM.INP.Spaces.Add(newSpace);
                }
            }
        }

        /// <summary>
        /// Overwrites every space GUID with a new random one. SpaceIndexFromGUID lookups rely on
        /// these being distinct.
        /// </summary>
        public static void GenerateSpaceGUIDs(clsProjectManager PM)
        {
            int numSpaces = PM.INP.Spaces.Count;
            for (int s = 0; s < numSpaces; s++)
            {
                PM.INP.Spaces[s].GUID = Guid.NewGuid().ToString();
            }
        }

        /// <summary>
        /// Records each surface's index in its parent space. The lists are appended to, so each
        /// space's list follows surface order.
        /// </summary>
        public static void SurfaceIndicesForSpaces(clsProjectManager PM)
        {
            int numSurfaces = PM.INP.Surfaces.Count;
            for (int zNum = 0; zNum < numSurfaces; zNum++)
            {
                PM.INP.Surfaces[zNum].ParentSpace(PM).SurfaceIndices.Add(zNum);
            }
        }

        /// <summary>
        /// FacadeLength is the sum of the widths of a space's vertical exterior walls.
        /// ExposedPerimeter is set to that same length only when the space has an underground floor
        /// (tilt 180); otherwise it stays 0.
        /// </summary>
        public static void CalculateFacadeLengths(clsProjectManager PM)
        {
            int numSpaces = PM.INP.Spaces.Count;
            for (int s = 0; s < numSpaces; s++)
            {
                clsINPSpace spaceRef = PM.INP.Spaces[s];
                spaceRef.FacadeLength = 0;
                spaceRef.ExposedPerimeter = 0;

                bool isExpStructure = false;
                int numSurfaces = spaceRef.SurfaceIndices.Count;
                for (int n = 0; n < numSurfaces; n++)
                {
                    clsINPSurface surfRef = PM.INP.Surfaces[spaceRef.SurfaceIndices[n]];
                    if (surfRef.Tilt == 90 && surfRef.SType == modEnums.SurfaceType.ExteriorWall)
                    {
                        // An exterior wall without a positive Width stops the run, because the
                        // length cannot be measured.
                        if (surfRef.Width <= 0)
                        {
                            modMisc.ErrorAndExit(PM, Strings.FMT_FailedToAnalyseFacadeLength, spaceRef.Name, "1019");
                        }
                        else
                        {
                            spaceRef.FacadeLength = spaceRef.FacadeLength + surfRef.Width;
                        }
                    }
                    else if (surfRef.Tilt == 180 && surfRef.SType == modEnums.SurfaceType.UndergroundWall)
                    {
                        isExpStructure = true;
                    }
                }

                if (isExpStructure)
                {
                    spaceRef.ExposedPerimeter = spaceRef.FacadeLength;
                }
            }
        }

        /// <summary>
        /// Builds a space's plan outline by chaining the bottom edges of its four-point vertical
        /// walls, both owned and linked. It returns an empty array for fewer than four walls and
        /// null when the chain breaks. For example, the four walls of a square give its four
        /// corners.
        /// </summary>
        public static float[,] GetAllWallCoords(clsProjectManager PM, clsINPSpace space)
        {
            float[,] allCoords;
            int numSurf = PM.INP.Surfaces.Count;
            clsINPSurface surfRef;

            List<WallCoord> allWalls = new List<WallCoord>();
            for (int s = 0; s < numSurf; s++)
            {
                surfRef = PM.INP.Surfaces[s];
                // A surface is kept when it is owned by the space, or when it is an interior
                // surface that links to it.
                if (surfRef.ParentSpace(PM) != space && (surfRef.SType != modEnums.SurfaceType.InteriorWall || surfRef.LinkSpace(PM) != space))
                    continue;

                if (surfRef.Tilt != 90) continue;
                if (surfRef.NumGeomPoints != 4) continue;

                WallCoord newWall = new WallCoord();
                newWall.x1 = surfRef.X[0];
                newWall.y1 = surfRef.Y[0];
                // The bottom edge normally runs from point 0 to point 1. If point 1 coincides with
                // point 0, point 2 is used. A wall whose points 0, 1 and 2 all coincide is
                // dropped.
                if (surfRef.X[1] == surfRef.X[0] && surfRef.Y[1] == surfRef.Y[0])
                {
                    //== this is a totally redundant side - do not use=
                    if (surfRef.X[2] == surfRef.X[0] && surfRef.Y[2] == surfRef.Y[0]) continue;

                    newWall.x2 = surfRef.X[2];
                    newWall.y2 = surfRef.Y[2];
                }
                else
                {
                    newWall.x2 = surfRef.X[1];
                    newWall.y2 = surfRef.Y[1];
                }

                allWalls.Add(newWall);
            }

            if (allWalls.Count < 4)
            {
                return new float[0, 0];
            }

            // With n walls, the first wall gives two points and each of the next n-2 walls gives
            // one, so the array holds exactly n points. The last wall would only close the loop
            // back to the start, so it is never consumed.
            allCoords = new float[2, allWalls.Count];
            allCoords[0, 0] = allWalls[0].x1;
            allCoords[1, 0] = allWalls[0].y1;
            allCoords[0, 1] = allWalls[0].x2;
            allCoords[1, 1] = allWalls[0].y2;
            allWalls.RemoveAt(0);
            float lX = allCoords[0, 1];
            float lY = allCoords[1, 1];
            int n1 = 2;
            // Each step finds a wall with either end at the current end point and appends that
            // wall's far end. The loop stops when one wall remains.
            while (allWalls.Count > 1)
            {
                bool foundNext = false;
                for (int w = 0; w < allWalls.Count; w++)
                {
                    WallCoord thisWall = allWalls[w];
                    if (modMisc.Within2DP(thisWall.x1, lX) && modMisc.Within2DP(thisWall.y1, lY))
                    {
                        lX = thisWall.x2;
                        lY = thisWall.y2;
                        allCoords[0, n1] = lX;
                        allCoords[1, n1] = lY;
                        allWalls.RemoveAt(w);
                        n1 += 1;
                        foundNext = true;
                        break;
                    }

                    // The reversed-end match lets walls be traced in either direction.
                    if (modMisc.Within2DP(thisWall.x2, lX) && modMisc.Within2DP(thisWall.y2, lY))
                    {
                        lX = thisWall.x1;
                        lY = thisWall.y1;
                        allCoords[0, n1] = lX;
                        allCoords[1, n1] = lY;
                        allWalls.RemoveAt(w);
                        n1 += 1;
                        foundNext = true;
                        break;
                    }
                }

                if (foundNext) continue;

                //== nothing within 2dp - try a looser match=
                for (int w = 0; w < allWalls.Count; w++)
                {
                    // The 1-decimal match is only tried when no wall matches at 2 decimals.
                    WallCoord thisWall = allWalls[w];
                    if (modMisc.Within1DP(thisWall.x1, lX) && modMisc.Within1DP(thisWall.y1, lY))
                    {
                        lX = thisWall.x2;
                        lY = thisWall.y2;
                        allCoords[0, n1] = lX;
                        allCoords[1, n1] = lY;
                        allWalls.RemoveAt(w);
                        n1 += 1;
                        foundNext = true;
                        break;
                    }

                    if (modMisc.Within1DP(thisWall.x2, lX) && modMisc.Within1DP(thisWall.y2, lY))
                    {
                        lX = thisWall.x1;
                        lY = thisWall.y1;
                        allCoords[0, n1] = lX;
                        allCoords[1, n1] = lY;
                        allWalls.RemoveAt(w);
                        n1 += 1;
                        foundNext = true;
                        break;
                    }
                }

                // A gap in the chain means the walls do not form a single loop.
                if (!foundNext) return null;
            }

            // floorSize is the last column index. A closing point that repeats the first one is
            // dropped.
            var floorSize = allCoords.Length / 2 - 1;
            if (modMisc.Within2DP(allCoords[0, 0], allCoords[0, floorSize]) && modMisc.Within2DP(allCoords[1, 0], allCoords[1, floorSize]))
            {
                float[,] returnCoords = new float[2, floorSize];
                for (int i = 0; i < floorSize; i++)
                {
                    returnCoords[0, i] = allCoords[0, i];
                    returnCoords[1, i] = allCoords[1, i];
                }

                return returnCoords;
            }

            return allCoords;
        }

        /// <summary>
        /// Two surfaces count as close unless both have file-defined XY and their X or Y offsets
        /// differ by more than the sum of each one's larger side. For example, 3x2 and 4x4 give a
        /// limit of 7, so an offset of 5 passes and 8 fails.
        /// </summary>
        public static bool SurfacesCloseRough(clsINPSurface Surf1, clsINPSurface Surf2)
        {
            if (!Surf1.FileDefinedXY)
            {
                return true;
            }

            if (!Surf2.FileDefinedXY)
            {
                return true;
            }

            float maxSize = Math.Max(Surf1.Width, Surf1.Height) + Math.Max(Surf2.Width, Surf2.Height);

            float difX = Surf1.XCoord - Surf2.XCoord;
            if (difX < 0) difX = -difX;
            if (difX > maxSize) return false;

            difX = Surf1.YCoord - Surf2.YCoord;
            if (difX < 0) difX = -difX;
            if (difX > maxSize) return false;

            return true;
        }

        /// <summary>
        /// Returns the space index that storey myMIndex of this surface should link to. Storey 1 is
        /// the original. SubGUIDS[m-2] is storey m's copy, tilt 0 surfaces link upwards and tilt
        /// 180 surfaces link downwards. The branches depend on which sides are multiplied, whether
        /// floors are defined, and whether a plenum sits between storeys.
        /// </summary>
        public static int FindSurfLinkIndex(clsProjectManager PM, clsINPSurface mySurface, int myZIndex, int myMIndex)
        {
            //== myZIndex = zero based index (Z value) of parentspace=
            //== myMIndex = floor being updated=
            int zReturn = 0;

            int multVal;
            clsINPFloor floor = null;

            // OnMultiFloor and LinksMultiFloor tell whether the parent side and the linked side
            // are multiplied. Together they select one of four branches below.
            clsINPSpace parentSpace = mySurface.ParentSpace(PM);
            clsINPSpace linkSpace = mySurface.LinkSpace(PM);
            bool hasMultiPar = mySurface.OnMultiFloor(PM);
            bool hasMultiLink = mySurface.LinksMultiFloor(PM);
            if (hasMultiPar)
            {
                //== we are ON a multifloor=

                if (PM.INP.Floors.Count > 0)
                {
                    //== given structure is better than convention=
                    multVal = parentSpace.ParentFloorIndex;
                    // When floors are defined, multVal is the floor's Multiplier. Otherwise it is
                    // the space's own FloorMultiplier.
                    floor = PM.INP.Floors[multVal];
                    multVal = floor.Multiplier;
                }
                else
                {
                    multVal = parentSpace.FloorMultiplier;
                }

                // Both sides are multiplied.
                if (hasMultiLink)
                {
                    //== we LINK TO a multifloor=


                    if (PM.INP.Floors.Count > 0)
                    {
                        zReturn = modData.SpaceIndexFromGUID(PM, linkSpace.GUID);
                        // Storey 1 keeps the linked space itself. Looking up its own GUID returns
                        // the same index.
                        if (myMIndex == 1)
                        {
                            //== link to ground floor=
                            zReturn = modData.SpaceIndexFromGUID(PM, PM.INP.Spaces[zReturn].GUID);
                        }
                        else if (parentSpace.SubGUIDS.Count() > 0 && parentSpace.SubGUIDS.Contains(linkSpace.GUID))
                        {
                            //== link to a copy of the same space on another floor=
                            if (mySurface.Tilt == 0)
                            {
                                // When the link is a copy of the same space, a ceiling goes to the
                                // next index up and a floor to the previous one. The top storey's
                                // ceiling uses the linked space's original name.
                                zReturn = myZIndex + 1;
                                if (myMIndex == multVal)
                                    zReturn = modData.SpaceIndexFromName(PM, mySurface.LinkSpaceName);
                            }
                            else
                            {
                                zReturn = myZIndex - 1;
                            }
                        }
                        else
                        {
                            //== floors without subspaces where multiplier matters=
                            zReturn = modData.SpaceIndexFromGUID(PM, PM.INP.Spaces[zReturn].SubGUIDS[myMIndex - 2]);
                        }
                    }
                    else if (linkSpace.IsPlenum)
                    {
                        // With no TotalFloorHeight, or one equal to the space's own Volume/Area,
                        // the space and its plenum repeat as one unit. Storey 1 then links to the
                        // plenum's last copy, storey 2 to the parent space's index, and higher
                        // storeys to myZIndex - 1.
                        if (parentSpace.TotalFloorHeight == 0 || modMisc.Within2DP(parentSpace.TotalFloorHeight, parentSpace.Volume / parentSpace.Area))
                        {
                            //== so the whole unit and plenum are multiplied=
                            if (myMIndex == 1)
                            {
                                //== so linked to top of plenum=
                                zReturn = modData.SpaceIndexFromGUID(PM, linkSpace.SubGUIDS.Last());
                            }
                            else if (myMIndex == 2)
                            {
                                //== so linked to bottom of plenum=
                                zReturn = mySurface.ParentSpaceIndex;
                            }
                            else
                            {
                                //== so linked to spaces above and below=
                                zReturn = myZIndex - 1;
                            }
                        }
                        else if (myMIndex > 1)
                        {
                            //== plenum space has floor in it=
                            zReturn = modData.SpaceIndexFromGUID(PM, mySurface.LinkSpace(PM).SubGUIDS[myMIndex - 2]);
                        }
                        else
                        {
                            zReturn = modData.SpaceIndexFromGUID(PM, linkSpace.GUID);
                        }
                    }
                }
                else
                {
                    // Only the parent side is multiplied. A ceiling on the top storey links to the
                    // original linked space.
                    if (mySurface.Tilt == 0)
                    {
                        if (myMIndex == multVal)
                        {
                            zReturn = modData.SpaceIndexFromGUID(PM, linkSpace.GUID);
                        }
                        else if (PM.INP.Floors.Count > 0)
                        {
                            // A FloorHeight equal to SpaceHeight means there is no plenum band, so
                            // the ceiling goes to the parent's own copy one storey up
                            // (SubGUIDS[m-1] is storey m+1). Otherwise the linked index is offset
                            // by m-1.
                            if (floor.FloorHeight == floor.SpaceHeight)
                            {
                                zReturn = modData.SpaceIndexFromGUID(PM, parentSpace.SubGUIDS[myMIndex - 1]);
                            }
                            else
                            {
                                //== building with a plenum above every floor=
                                zReturn = modData.SpaceIndexFromGUID(PM, linkSpace.GUID);
                                zReturn += myMIndex - 1;
                            }
                        }
                        else
                        {
                            zReturn = myZIndex + 1;
                        }
                    }
                    else
                    {
                        // For floors, storey 1 keeps the original link.
                        if (myMIndex == 1)
                        {
                            zReturn = modData.SpaceIndexFromGUID(PM, linkSpace.GUID);
                        }
                        else if (PM.INP.Floors.Count > 0)
                        {
                            // Without a plenum, a floor links to the index just below this one.
                            if (floor.FloorHeight == floor.SpaceHeight)
                            {
                                zReturn = myZIndex - 1;
                            }
                            else
                            {
                                //== building with a plenum above every floor=
                                zReturn = FindPlenumIndex(PM, mySurface);
                                // With a plenum on every storey, storey m's floor sits on storey
                                // m-1's plenum. That is the original plenum for m = 2 and
                                // SubGUIDS[m-3] above that.
                                if (myMIndex == 2)
                                {
                                    zReturn = modData.SpaceIndexFromGUID(PM, PM.INP.Spaces[zReturn].GUID);
                                }
                                else
                                {
                                    zReturn = modData.SpaceIndexFromGUID(PM, PM.INP.Spaces[zReturn].SubGUIDS[myMIndex - 3]);
                                }
                            }
                        }
                        else
                        {
                            // The no-floors case uses the same plenum test as the plenum branch
                            // above, based on TotalFloorHeight against Volume/Area.
                            if (parentSpace.TotalFloorHeight == 0 || modMisc.Within2DP(parentSpace.TotalFloorHeight, parentSpace.Volume / parentSpace.Area))
                            {
                                if (myMIndex == 2)
                                {
                                    zReturn = mySurface.ParentSpaceIndex;
                                }
                                else
                                {
                                    zReturn = myZIndex - 1;
                                }
                            }
                            else
                            {
                                //== building with a plenum above every floor=
                                zReturn = FindPlenumIndex(PM, mySurface);
                                if (myMIndex == 2)
                                {
                                    zReturn = modData.SpaceIndexFromGUID(PM, PM.INP.Spaces[zReturn].GUID);
                                }
                                else
                                {
                                    zReturn = modData.SpaceIndexFromGUID(PM, PM.INP.Spaces[zReturn].SubGUIDS[myMIndex - 3]);
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                //== we are NOT on a multifloor=

                if (hasMultiLink)
                {
                    //== we LINK TO a multifloor=

                    if (mySurface.Tilt == 0)
                    {
                        //== just link to the lowest link space=
                        zReturn = modData.SpaceIndexFromGUID(PM, linkSpace.GUID);
                    }
                    else
                    {
                        // The parent is not multiplied but the link is. A ceiling links to the
                        // lowest copy (the original) and a floor to the top copy.
                        zReturn = modData.SpaceIndexFromGUID(PM, linkSpace.SubGUIDS.Last());
                    }
                }
                else
                {
                    //== no multifloors on either side=
                    zReturn = mySurface.LinkSpaceIndex;
                }
            }

            return zReturn;
        }

        /// <summary>
        /// Returns the link of the first tilt-0 surface owned by the same parent space.
        /// </summary>
        public static int FindPlenumIndex(clsProjectManager PM, clsINPSurface mySurface)
        {
            int pIndex = mySurface.ParentSpaceIndex;

            int numSurfaces = PM.INP.Surfaces.Count;
            for (int i = 0; i < numSurfaces; i++)
            {
                if (PM.INP.Surfaces[i].ParentSpaceIndex == pIndex)
                {
                    if (PM.INP.Surfaces[i].Tilt == 0)
                    {
                        return PM.INP.Surfaces[i].LinkSpaceIndex;
                    }
                }
            }

            // A space with no ceiling surface stops the run. The return only satisfies the
            // compiler.
            modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1093");
            return 0;
        }

        /// <summary>
        /// Returns the same array when the winding code is 1, a reversed copy for code 2, and null
        /// when the winding cannot be determined.
        /// </summary>
        private static float[,] ClockwiseFootprint(clsProjectManager PM, float[,] myCoords)
        {
            int myWinding = CheckWindingIsClockwise(PM, myCoords, false);
            if (myWinding == 3) return null;
            if (myWinding == 1) return myCoords;

            int numCoords = myCoords.GetLength(1);
            float[,] newCoords = new float[2, numCoords];
            //== get clockwise coords=

            for (int i = 0; i < numCoords; i++)
            {
                newCoords[0, i] = myCoords[0, numCoords - 1 - i];
                newCoords[1, i] = myCoords[1, numCoords - 1 - i];
            }

            return newCoords;
        }

        /// <summary>
        /// The mirror of ClockwiseFootprint: it keeps code 2 and reverses code 1.
        /// </summary>
        private static float[,] AntiClockwiseFootprint(clsProjectManager PM, float[,] myCoords)
        {
            int myWinding = CheckWindingIsClockwise(PM, myCoords, false);
            if (myWinding == 3) return null;
            if (myWinding == 2) return myCoords;

            int numCoords = myCoords.GetLength(1);
            float[,] newCoords = new float[2, numCoords];

            //== get anticlockwise coords=
            for (int i = 0; i < numCoords; i++)
            {
                newCoords[0, i] = myCoords[0, numCoords - 1 - i];
                newCoords[1, i] = myCoords[1, numCoords - 1 - i];
            }

            return newCoords;
        }



        /// <summary>
        /// Returns {index in fp1, index in fp2} for the first pair of points within 0.01 of each
        /// other, scanning fp1 in the outer loop. It returns null when no pair is that close.
        /// </summary>
        private static int[] FootprintsShareAPoint(float[,] fp1, float[,] fp2)
        {
            float matchLimit = 0.01f;
            for (int i = 0; i < fp1.GetLength(1); i++)
            {
                for (int j = 0; j < fp2.GetLength(1); j++)
                {
                    float xx = fp1[0, i] - fp2[0, j];
                    float yy = fp1[1, i] - fp2[1, j];
                    if (modMisc.Hypot(xx, yy) <= matchLimit)
                    {
                        return new[] { i, j };
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Returns a new array with column v removed and the order of the other points kept.
        /// </summary>
        private static float[,] DropVertex(float[,] myCoords, int v)
        {
            float[,] myReturn = new float[2, myCoords.GetLength(1) - 1];

            int r = 0;
            for (int i = 0; i < v; i++)
            {
                myReturn[0, r] = myCoords[0, i];
                myReturn[1, r] = myCoords[1, i];
                r += 1;
            }

            for (int i = v + 1; i < myCoords.GetLength(1); i++)
            {
                myReturn[0, r] = myCoords[0, i];
                myReturn[1, r] = myCoords[1, i];
                r += 1;
            }

            return myReturn;
        }

        /// <summary>
        /// Walks triples of consecutive points, wrapping at the end. It drops a point that repeats
        /// its neighbour (edge under 0.01) or whose two edges run in the same or opposite
        /// direction. For example, in (0,0), (5,0), (10,0), (10,10) the point (5,0) is dropped.
        /// </summary>
        private static float[,] PurgeRedundant(float[,] myCoords, float slopeTolerance)
        {
            int num = myCoords.GetLength(1);

            int i = 0;

            while (i < num)
            {
                //== we cannot possibly have been left with just two points unless there is an error=
                if (num < 2) return null;

                // After each drop, i moves back by up to two, so the triples that included the
                // removed point are checked again.
                int p1 = i;
                int p2 = i + 1;
                if (p2 >= num) p2 -= num;
                int p3 = i + 2;
                if (p3 >= num) p3 -= num;

                float diffX1 = myCoords[0, p2] - myCoords[0, p1];
                float diffY1 = myCoords[1, p2] - myCoords[1, p1];
                // Edges are scaled by their largest absolute component, so parallel edges of
                // different lengths give the same direction pair, such as (1, 0.5).
                float denom1 = Math.Max(Math.Abs(diffX1), Math.Abs(diffY1));
                if (denom1 < 0.01)
                {
                    //== two equal consecutive points=
                    myCoords = DropVertex(myCoords, p2);
                    num -= 1;
                    if (i > 0) i -= 1;
                    if (i > 0) i -= 1;
                }
                else
                {
                    diffX1 /= denom1;
                    diffY1 /= denom1;

                    float diffX2 = myCoords[0, p3] - myCoords[0, p2];
                    float diffY2 = myCoords[1, p3] - myCoords[1, p2];
                    float denom2 = Math.Max(Math.Abs(diffX2), Math.Abs(diffY2));
                    if (denom2 < 0.01)
                    {
                        //== two equal consecutive points=
                        myCoords = DropVertex(myCoords, p3);
                        num -= 1;
                        if (i > 0) i -= 1;
                        if (i > 0) i -= 1;
                    }
                    else
                    {
                        diffX2 /= denom2;
                        diffY2 /= denom2;
                        // An opposite direction marks a spike that folds back on itself. The
                        // middle point is removed just as for a straight run.
                        if (modMisc.IsWithin(slopeTolerance, diffX1, diffX2) && modMisc.IsWithin(slopeTolerance, diffY1, diffY2))
                        {
                            //== same slope=
                            myCoords = DropVertex(myCoords, p2);
                            num -= 1;
                            if (i > 0) i -= 1;
                            if (i > 0) i -= 1;
                        }
                        else if (modMisc.IsWithin(slopeTolerance, diffX1, -diffX2) && modMisc.IsWithin(slopeTolerance, diffY1, -diffY2))
                        {
                            //== slope is opposite=
                            myCoords = DropVertex(myCoords, p2);
                            num -= 1;
                            if (i > 0) i -= 1;
                            if (i > 0) i -= 1;
                        }
                        else
                        {
                            //== slopes are different=
                            i += 1;
                        }
                    }
                }
            }

            return myCoords;
        }

        /// <summary>
        /// Splits each edge into equal steps by inserting floor(length/maxChop) extra points. For
        /// example, an edge of 0.23 with maxChop 0.05 gets 4 points, 0.0575 apart.
        /// </summary>
        private static float[,] DiceUp(float[,] coords, float maxChop)
        {
            int numpoints = coords.GetLength(1);
            int[] nums = new int[coords.GetLength(1)];
            for (int i = 0; i < coords.GetLength(1); i++)
            {
                int ii = i + 1;
                if (ii == coords.GetLength(1)) ii = 0;

                float diffX = coords[0, ii] - coords[0, i];
                float diffY = coords[1, ii] - coords[1, i];
                // The extra point count for every edge is worked out first, so the output array
                // can be sized exactly.
                int newPoints = (int)Math.Floor(modMisc.Hypot(diffX, diffY) / maxChop);

                nums[i] = newPoints;
                numpoints += newPoints;
            }

            float[,] myReturn = new float[2, numpoints];

            int j = 0;
            for (int i = 0; i < coords.GetLength(1); i++)
            {
                myReturn[0, j] = coords[0, i];
                myReturn[1, j] = coords[1, i];
                j += 1;
                if (nums[i] > 0)
                {
                    int ii = i + 1;
                    if (ii == coords.GetLength(1)) ii = 0;
                    float diffX = coords[0, ii] - coords[0, i];
                    float diffY = coords[1, ii] - coords[1, i];
                    float quotX = diffX / nums[i];
                    float quotY = diffY / nums[i];
                    for (int k = 0; k < nums[i]; k++)
                    {
                        myReturn[0, j] = myReturn[0, j - 1] + quotX;
                        myReturn[1, j] = myReturn[1, j - 1] + quotY;
                        j += 1;
                    }
                }
            }

            return myReturn;
        }

        /// <summary>
        /// For each pair of spaces, looks for a single horizontal interior surface between them
        /// that has no vertices yet. Its outline is set to the overlap of the two spaces'
        /// footprints, at the base of whichever space is above. A pair with two such surfaces is
        /// skipped.
        /// </summary>
        private static void ResolveUndefinedLinkFloors(clsProjectManager PM)
        {
            for (int sNumA = 0; sNumA < PM.INP.Spaces.Count; sNumA++)
            {
                clsINPSpace spaceA = PM.INP.Spaces[sNumA];
                for (int sNumB = sNumA + 1; sNumB < PM.INP.Spaces.Count; sNumB++)
                {
                    clsINPSpace spaceB = PM.INP.Spaces[sNumB];
                    clsINPSurface holeSurf = null;
                    // Surfaces that link to their own parent are skipped, as is any surface that
                    // already has points.
                    for (int i = 0; i < PM.INP.Surfaces.Count; i++)
                    {
                        clsINPSurface sRef = PM.INP.Surfaces[i];
                        if (sRef.Tilt != 0 && sRef.Tilt != 180) continue;
                        if (sRef.SType != modEnums.SurfaceType.InteriorWall) continue;
                        if (sRef.ParentSpaceIndex == sRef.LinkSpaceIndex)
                        {
                            //=== self referencing surface - sort later=
                            continue;
                        }

                        if (sRef.ParentSpaceIndex != sNumA && sRef.LinkSpaceIndex != sNumA) continue;
                        if (sRef.ParentSpaceIndex != sNumB && sRef.LinkSpaceIndex != sNumB) continue;
                        if (sRef.NumGeomPoints > 0) continue;

                        // Finding a second candidate clears the choice and ends the search, so an
                        // ambiguous pair is left alone.
                        if (holeSurf != null)
                        {
                            holeSurf = null;
                            break;
                        }

                        holeSurf = sRef;
                    }

                    if (holeSurf == null) continue;

                    float[,] myFootprintA = GetSpaceFootprint(PM, spaceA);
                    float[,] myFootprintB = GetSpaceFootprint(PM, spaceB);

                    float[,] newFootprint = null;

                    if (myFootprintA != null && myFootprintB != null)
                    {
                        newFootprint = OverlappingPolygon(PM, myFootprintA, myFootprintB);
                    }

                    if (newFootprint == null) continue;

                    holeSurf.SetNumGeomPoints(newFootprint.GetUpperBound(1) + 1);
                    float desiredZ;
                    // A ceiling owned by A means B is above, and a floor owned by A means A is
                    // above. The Z comes from the upper space's lowest wall.
                    if (holeSurf.Tilt == 0)
                    {
                        if (holeSurf.ParentSpaceIndex == sNumA)
                        {
                            desiredZ = spaceB.FindLowestWallZ(PM);
                        }
                        else
                        {
                            desiredZ = spaceA.FindLowestWallZ(PM);
                        }
                    }
                    else
                    {
                        if (holeSurf.ParentSpaceIndex == sNumA)
                        {
                            desiredZ = spaceA.FindLowestWallZ(PM);
                        }
                        else
                        {
                            desiredZ = spaceB.FindLowestWallZ(PM);
                        }
                    }

                    for (int i = 0; i <= newFootprint.GetUpperBound(1); i++)
                    {
                        holeSurf.X[i] = newFootprint[0, i];
                        holeSurf.Y[i] = newFootprint[1, i];
                        holeSurf.Z[i] = desiredZ;
                    }

                    holeSurf.Adjusted = true;
                }
            }
        }

        /// <summary>
        /// Traces the plan overlap of two outlines. It starts on the polygon that reaches furthest
        /// past the other and inserts the crossing points into both point lists. It then joins the
        /// part of that polygon between the two crossings with the other polygon's path from the
        /// second crossing. Anything but exactly two crossings, or a result outside either bounding
        /// box, gives null.
        /// </summary>
        private static float[,] OverlappingPolygon(clsProjectManager PM, float[,] poly1, float[,] poly2)
        {
            //== returns footprint of the overlap of poly1 and poly2=
            float xMin1;
            float xMin2;
            float yMin1;
            float yMin2;
            float yMax1;
            float yMax2;
            float xMax1;
            float xMax2;

            //== use antiClockwise for this=

            if (poly1.GetUpperBound(1) < 3) return null;
            // Each polygon needs at least four points.
            if (poly2.GetUpperBound(1) < 3) return null;

            // Both inputs are put into winding code 2. An outline whose winding cannot be
            // determined stops the run here, because allowStop is true.
            if (CheckWindingIsClockwise(PM, poly1, true) != 2)
            {
                poly1 = AntiClockwiseFootprint(PM, poly1);
                if (poly1 == null) return null;
            }

            if (CheckWindingIsClockwise(PM, poly2, true) != 2)
            {
                poly2 = AntiClockwiseFootprint(PM, poly2);
                if (poly2 == null) return null;
            }

            List<float> pNewX = new List<float>();
            List<float> pNewY = new List<float>();

            List<float> pP1X = new List<float>();
            List<float> pP1Y = new List<float>();
            List<float> pFinalX = new List<float>();
            List<float> pFinalY = new List<float>();

            List<float> tempPX = new List<float>();
            List<float> tempPY = new List<float>();

            //== get max min of both polygons=
            xMin1 = poly1[0, 0];
            xMax1 = poly1[0, 0];
            yMin1 = poly1[1, 0];
            yMax1 = poly1[1, 0];
            for (int i = 1; i <= poly1.GetUpperBound(1); i++)
            {
                if (poly1[0, i] < xMin1) xMin1 = poly1[0, i];
                if (poly1[0, i] > xMax1) xMax1 = poly1[0, i];
                if (poly1[1, i] < yMin1) yMin1 = poly1[1, i];
                if (poly1[1, i] > yMax1) yMax1 = poly1[1, i];
            }

            xMin2 = poly2[0, 0];
            xMax2 = poly2[0, 0];
            yMin2 = poly2[1, 0];
            yMax2 = poly2[1, 0];
            for (int i = 1; i <= poly2.GetUpperBound(1); i++)
            {
                if (poly2[0, i] < xMin2) xMin2 = poly2[0, i];
                if (poly2[0, i] > xMax2) xMax2 = poly2[0, i];
                if (poly2[1, i] < yMin2) yMin2 = poly2[1, i];
                if (poly2[1, i] > yMax2) yMax2 = poly2[1, i];
            }

            float[,] pChanged;
            float[,] pOther;
            bool bisectingIsHorizontal;
            float cutPoint;

            // The first bound that differs picks pChanged, the polygon whose extreme vertex lies
            // outside the other one. Identical bounding boxes give null.
            if (xMin1 < xMin2)
            {
                pChanged = poly1;
                pOther = poly2;
                bisectingIsHorizontal = false;
                cutPoint = xMin1;
            }
            else if (xMin1 > xMin2)
            {
                pChanged = poly2;
                pOther = poly1;
                bisectingIsHorizontal = false;
                cutPoint = xMin2;
            }
            else if (xMax1 < xMax2)
            {
                pChanged = poly2;
                pOther = poly1;
                bisectingIsHorizontal = false;
                cutPoint = xMax2;
            }
            else if (xMax1 > xMax2)
            {
                pChanged = poly1;
                pOther = poly2;
                bisectingIsHorizontal = false;
                cutPoint = xMax1;
            }
            else if (yMin1 < yMin2)
            {
                pChanged = poly1;
                pOther = poly2;
                bisectingIsHorizontal = true;
                cutPoint = yMin1;
            }
            else if (yMin1 > yMin2)
            {
                pChanged = poly2;
                pOther = poly1;
                bisectingIsHorizontal = true;
                cutPoint = yMin2;
            }
            else if (yMax1 < yMax2)
            {
                pChanged = poly2;
                pOther = poly1;
                bisectingIsHorizontal = true;
                cutPoint = yMax2;
            }
            else if (yMax1 > yMax2)
            {
                pChanged = poly1;
                pOther = poly2;
                bisectingIsHorizontal = true;
                cutPoint = yMax1;
            }
            else
            {
                //== Both corners match=
                return null;
            }

            // The walk starts at a vertex lying exactly on cutPoint, so it begins outside the
            // overlap.
            int pChangeStart = -1; //== the original point in the original footprint=
            for (int i = 0; i <= pChanged.GetUpperBound(1); i++)
            {
                if (bisectingIsHorizontal)
                {
                    if (pChanged[1, i] != cutPoint) continue;

                    pChangeStart = i;
                    break;
                }

                if (pChanged[0, i] != cutPoint) continue;

                pChangeStart = i;
                break;
            }

            if (pChangeStart == -1) return null;

            //== current points of import=
            int pCrossPoint = pChangeStart;
            int lineCrosses = 0;
            int pCrossNext;
            int pForCross;
            int pBackCross;

            //== all pairs with sides of crossing polygon=
            float[] pWall1Back = { 0, 0 };
            float[] pWall1Fore = { 0, 0 };
            float[] pWall2Back = { 0, 0 };
            float[] pWall2Fore = { 0, 0 };

            // The pChanged points are copied starting from that vertex, and the other polygon is
            // copied in its own order.
            do
            {
                pNewX.Add(pChanged[0, pCrossPoint]);
                pNewY.Add(pChanged[1, pCrossPoint]);
                pCrossPoint += 1;
                if (pCrossPoint > pChanged.GetUpperBound(1)) pCrossPoint = 0;
            } while (pCrossPoint != pChangeStart);

            pForCross = 0;
            while (pForCross <= pOther.GetUpperBound(1))
            {
                pP1X.Add(pOther[0, pForCross]);
                pP1Y.Add(pOther[1, pForCross]);
                pForCross += 1;
            }

            bool crossFound = false;
            float tempX = 0;
            float tempY = 0;

            // Each pass inserts at most one new crossing into both lists and restarts the search,
            // until a full pass finds nothing new.
            do
            {
                crossFound = false;
                pCrossPoint = 0;
                while (pCrossPoint < pNewX.Count)
                {
                    pCrossNext = pCrossPoint + 1;
                    if (pCrossNext == pNewX.Count) pCrossNext = 0;

                    pWall1Back[0] = pNewX[pCrossPoint];
                    pWall1Back[1] = pNewY[pCrossPoint];
                    pWall1Fore[0] = pNewX[pCrossNext];
                    pWall1Fore[1] = pNewY[pCrossNext];

                    pForCross = 0;
                    while (pForCross < pP1X.Count)
                    {
                        pBackCross = pForCross + 1;
                        if (pBackCross == pP1X.Count) pBackCross = 0;

                        pWall2Back[0] = pP1X[pForCross];
                        pWall2Back[1] = pP1Y[pForCross];
                        pWall2Fore[0] = pP1X[pBackCross];
                        pWall2Fore[1] = pP1Y[pBackCross];

                        // Crossings within 0.001 of one already recorded are ignored, so a
                        // crossing at a shared vertex is counted once.
                        bool gotCross = LinesCross(PM, pWall1Back, pWall1Fore, pWall2Back, pWall2Fore, ref tempX, ref tempY);
                        if (gotCross)
                        {
                            //== avoid overlapping points - go to next=
                            crossFound = false;
                            for (int i = 0; i < tempPX.Count; i++)
                            {
                                if (!modMisc.IsWithin(0.001f, tempPX[i], tempX)) continue;
                                if (!modMisc.IsWithin(0.001f, tempPY[i], tempY)) continue;

                                //=== we have this point - so avoid=
                                crossFound = true;
                                break;
                            }


                            if (crossFound)
                            {
                                crossFound = false;
                            }
                            else
                            {
                                lineCrosses += 1;
                                // A third distinct crossing means the overlap is not a single
                                // simple region.
                                if (lineCrosses > 2)
                                {
                                    return null;
                                }

                                tempPX.Add(tempX);
                                tempPY.Add(tempY);

                                // A crossing is inserted after the edge's start only when it is
                                // not already one of the edge's ends.
                                if (!modMisc.IsWithin(0.001f, pWall1Back[0], tempX) || !modMisc.IsWithin(0.001f, pWall1Back[1], tempY))
                                {
                                    if (!modMisc.IsWithin(0.001f, pWall1Fore[0], tempX) || !modMisc.IsWithin(0.001f, pWall1Fore[1], tempY))
                                    {
                                        if (pCrossNext == 0)
                                        {
                                            pNewX.Add(tempX);
                                            pNewY.Add(tempY);
                                        }
                                        else
                                        {
                                            pNewX.Insert(pCrossNext, tempX);
                                            pNewY.Insert(pCrossNext, tempY);
                                        }
                                    }
                                }

                                // The other polygon gets the same point, so both lists hold both
                                // crossings at the matching places.
                                if (!modMisc.IsWithin(0.001f, pWall2Back[0], tempX) || !modMisc.IsWithin(0.001f, pWall2Back[1], tempY))
                                {
                                    if (!modMisc.IsWithin(0.001f, pWall2Fore[0], tempX) || !modMisc.IsWithin(0.001f, pWall2Fore[1], tempY))
                                    {
                                        pP1X.Insert(pBackCross, tempX);
                                        pP1Y.Insert(pBackCross, tempY);
                                    }
                                }

                                crossFound = true;
                                break;
                            }
                        }

                        pForCross += 1;
                    }

                    if (crossFound)
                    {
                        break;
                    }

                    pCrossPoint += 1;
                }
            } while (crossFound);

            if (lineCrosses != 2)
            {
                //=== anything other than two crossings cannot be resolved=
                return null;
            }

            // Copies pChanged from the first crossing up to and including the second. tempX/tempY
            // keep the second crossing for the join.
            crossFound = false;
            for (int i = 0; i < pNewX.Count; i++)
            {
                if (crossFound)
                {
                    pFinalX.Add(pNewX[i]);
                    pFinalY.Add(pNewY[i]);
                }

                for (int j = 0; j < tempPX.Count; j++)
                {
                    if (!modMisc.IsWithin(0.001f, tempPX[j], pNewX[i])) continue;
                    if (!modMisc.IsWithin(0.001f, tempPY[j], pNewY[i])) continue;

                    //== overlap found=
                    if (crossFound)
                    {
                        tempX = pNewX[i];
                        tempY = pNewY[i];
                        i = pNewX.Count;
                        break;
                    }

                    pFinalX.Add(pNewX[i]);
                    pFinalY.Add(pNewY[i]);
                    crossFound = true;
                    break;
                }
            }

            // jump2Index is the place in the other polygon where the second crossing sits.
            int jump2Index = -1; //== spot at which other polygon rejoins new one=
            for (int j = 0; j < pP1X.Count; j++)
            {
                if (!modMisc.IsWithin(0.001f, tempX, pP1X[j])) continue;
                if (!modMisc.IsWithin(0.001f, tempY, pP1Y[j])) continue;

                //== overlap found=
                jump2Index = j;
                break;
            }

            if (jump2Index == -1) return null;

            List<float> pLeftX = new List<float>();
            List<float> pLeftY = new List<float>();

            //--- add points starting from the other overlap=
            pForCross = jump2Index;
            do
            {
                pLeftX.Add(pP1X[pForCross]);
                pLeftY.Add(pP1Y[pForCross]);
                pForCross += 1;
                if (pForCross >= pP1X.Count) pForCross = 0;
            } while (pForCross != jump2Index);

            //=== connect point already added, so close cycle=
            crossFound = true;
            // The other polygon's path is added from just after the second crossing up to the next
            // crossing. That returns to the first crossing, and the duplicate is removed by
            // PurgeRedundant.
            for (int i = 1; i < pLeftX.Count; i++)
            {
                if (crossFound)
                {
                    pFinalX.Add(pLeftX[i]);
                    pFinalY.Add(pLeftY[i]);
                }

                for (int j = 0; j < tempPX.Count; j++)
                {
                    if (!modMisc.IsWithin(0.001f, tempPX[j], pLeftX[i])) continue;
                    if (!modMisc.IsWithin(0.001f, tempPY[j], pLeftY[i])) continue;

                    //== overlap found=
                    i = pLeftX.Count;
                    break;
                }
            }

            // Fewer than three points cannot form an outline.
            if (pFinalX.Count < 3) return null;

            if (pFinalX.Count != pFinalY.Count) return null;

            float[,] fin = new float[2, pFinalX.Count];
            for (int i = 0; i < pFinalX.Count; i++)
            {
                fin[0, i] = pFinalX[i];
                fin[1, i] = pFinalY[i];
            }

            // The duplicate and collinear points left by the splicing are removed before the final
            // checks.
            fin = PurgeRedundant(fin, 0.005f);
            if (fin == null) return null;

            if (fin.GetUpperBound(1) < 2)
            {
                return null;
            }

            if (CheckWindingIsClockwise(PM, fin, false) == 3)
            {
                return null;
            }

            // Every result point must lie within 0.01 of both inputs' bounding boxes. A point
            // outside them means the trace left the overlap.
            for (int i = 0; i <= fin.GetUpperBound(1); i++)
            {
                float x = fin[0, i];
                float y = fin[1, i];
                if (x > xMax1 + 0.01 || x > xMax2 + 0.01)
                {
                    return null;
                }

                if (x + 0.01 < xMin1 || x + 0.01 < xMin2)
                {
                    return null;
                }

                if (y > yMax1 + 0.01 || y > yMax2 + 0.01)
                {
                    return null;
                }

                if (y + 0.01 < yMin1 || y + 0.01 < yMin2)
                {
                    return null;
                }
            }
            return fin;
        }

        /// <summary>
        /// For each space with at least two owned floors, removes undefined floors (no vertices,
        /// positive area) whose area is under 2% of the total. For example, floors of 100 and 1.5
        /// give a total of 101.5, and since 1.5 is below 2.03 it is removed.
        /// </summary>
        private static void DeleteVerySmallFloors(clsProjectManager PM)
        {
            for (int s = 0; s < PM.INP.Spaces.Count; s++)
            {
                List<clsINPSurface> myFloors = new List<clsINPSurface>();
                for (int i = 0; i < PM.INP.Surfaces.Count; i++)
                {
                    clsINPSurface surfRef = PM.INP.Surfaces[i];
                    if (surfRef.ParentSpaceIndex != s) continue;
                    if (surfRef.Tilt != 180) continue;
                    // Only exterior and underground floors and adiabatic interior floors are
                    // counted. Other interior floors are skipped.
                    switch (surfRef.SType)
                    {
                        case modEnums.SurfaceType.ExteriorWall:
                        case modEnums.SurfaceType.UndergroundWall:
                            myFloors.Add(surfRef);
                            break;
                        default:
                            if (surfRef.SType != modEnums.SurfaceType.InteriorWall) continue;
                            if (surfRef.IntWallType != modEnums.IntWallType.Adiabatic) continue;
                            myFloors.Add(surfRef);
                            break;
                    }
                }

                if (myFloors.Count < 2) continue;

                float totalArea = 0;
                bool repeat;
                // At most one floor is removed per pass, and the pass is then repeated. Removing
                // an item inside the foreach would make the enumerator throw on its next step.
                do
                {
                    repeat = false;
                    foreach (clsINPSurface surfRef in myFloors)
                    {
                        totalArea += surfRef.Area;
                    }

                    foreach (clsINPSurface surfRef in myFloors)
                    {
                        if (surfRef.NumGeomPoints != 0) continue;
                        if (surfRef.Area <= 0) continue;
                        if (!(surfRef.Area < 0.02 * totalArea)) continue;

                        modMisc.AddCommentToLogFile(PM, modMisc.FmtStr(Strings.FMT_SmallUndefinedFloorRemoved, surfRef.Name));
                        // The list index is looked up again each time, because earlier deletions
                        // move surfaces.
                        PM.INP.DeleteSurface(PM.INP.Surfaces.IndexOf(surfRef));

                        myFloors.Remove(surfRef);
                        repeat = true;
                        break;
                    }
                } while (repeat);
            }
        }
    }
}
