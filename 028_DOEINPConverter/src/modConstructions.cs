using System;
using System.IO;
using System.Linq;
using Microsoft.Win32;


namespace DOE_INP_Converter
{
    static class modConstructions
    {
        #region Constructions from INP
        /// <summary>
        /// Takes the loaded raw input data and populates the appropriate InputData fields as necessary.
        /// </summary>
        /// <param name="PM">The ProjectManager object</param>
        /// <remarks></remarks>
        public static void ProcessBEConstructionInputData(DOE_INP_Converter.Classes.clsProjectManager PM)
        {
            int numSurfaces = 0;
            float progressStep;
            float progress = 0;
            float nextStep;

            // Needed to correctly calculate progress completed
            numSurfaces += 1;      // Surface construction names to indices
            numSurfaces += 1;      // Window gt names to indices
            numSurfaces += 1;      // Non-null IWs to Standard
            numSurfaces += 1;      // Construction layer names to indices
            numSurfaces += 1;      // Layer Material names to indices
            numSurfaces += 1;      // Resolve Construction Additional Heat Transfer
            numSurfaces += 1;      // Resolve GlassType Additional Heat Transfer

            numSurfaces += 1;      // SetUpINPBuildingElements
            numSurfaces += 1;      // Create BuildingElement names

            numSurfaces += 1;      // GlassType_ExtractDetails
            numSurfaces += 1;      // Panes_ExtractDetails

            numSurfaces += 1;      // SetUpINPFeatureShades
            numSurfaces += 1;      // SetUpINPGlassBEs

            // 100 / numSurfaces is integer division done before the float conversion, so with 13
            // steps each step is 7 and the bar ends at 91, not 100. Each step added to the counter
            // above must also get a matching progress call below, or the percentage drifts.
            progressStep = Convert.ToSingle(100 / numSurfaces);

            //******************************************************
            //Starting <--------------------------- Process materials and constructions

            SurfaceConstructionNamesToIndices(PM);
            nextStep = progress + progressStep;
            modMisc.ProgSetProgress(nextStep, true);
            progress = nextStep;

            WindowGTNamesToIndices(PM);
            nextStep = progress + progressStep;
            modMisc.ProgSetProgress(nextStep, true);
            progress = nextStep;

            NonNullIWsToStandard(PM);
            nextStep = progress + progressStep;
            modMisc.ProgSetProgress(nextStep, true);
            progress = nextStep;

            ConstructionLayerNamesToIndices(PM);
            nextStep = progress + progressStep;
            modMisc.ProgSetProgress(nextStep, true);
            progress = nextStep;

            LayerMaterialNamesToIndices(PM);
            nextStep = progress + progressStep;
            modMisc.ProgSetProgress(nextStep, true);
            progress = nextStep;

            ResolveConstructionAddHtTrans(PM);
            nextStep = progress + progressStep;
            modMisc.ProgSetProgress(nextStep, true);
            progress = nextStep;
            ResolveGlassTypeAddHtTrans(PM);
            nextStep = progress + progressStep;
            modMisc.ProgSetProgress(nextStep, true);
            progress = nextStep;

            SetUpINPBuildingElements(PM);
            nextStep = progress + progressStep;
            modMisc.ProgSetProgress(nextStep, true);
            progress = nextStep;

            CreateBuildingElementNames(PM);
            nextStep = progress + progressStep;
            modMisc.ProgSetProgress(nextStep, true);
            progress = nextStep;

            GlassTypeExtractDetails(PM);
            nextStep = progress + progressStep;
            modMisc.ProgSetProgress(nextStep, true);
            progress = nextStep;
            PanesExtractDetails(PM);
            nextStep = progress + progressStep;
            modMisc.ProgSetProgress(nextStep, true);
            progress = nextStep;

            SetUpINPFeatureShades(PM);
            nextStep = progress + progressStep;
            modMisc.ProgSetProgress(nextStep, true);
            progress = nextStep;
            SetUpINPGlassBEs(PM);
            nextStep = progress + progressStep;
            modMisc.ProgSetProgress(nextStep, true);
        }

        public static void WindowGTNamesToIndices(DOE_INP_Converter.Classes.clsProjectManager PM)
        {
            int i;
            int ub;
            DOE_INP_Converter.Classes.clsINPWindow Win;


            ub = PM.INP.Windows.Count;
            for (i = 0; i < ub; i++)
            {
                if (PM.INP.Windows[i].IsDoor == false)
                {
                    Win = PM.INP.Windows[i];
                    Win.GlassTypeIndex = GlassTypeIndexFromName(PM, Win.GlassTypeName, true);
                }
            }

        }

        public static void ResolveGlassTypeAddHtTrans(DOE_INP_Converter.Classes.clsProjectManager PM)
        {
            int i = 0;
            int uboldGTs, ubGTs;
            int j;
            bool EtcAlreadyExists;

            int ubWindow;
            DOE_INP_Converter.Classes.clsINPWindow Windw;
            DOE_INP_Converter.Classes.clsINPGlassType newGT, myGT;
            DOE_INP_Converter.Classes.clsINPSurface iSurf;


            if (PM.INP.AdditionalHeatTransfer == 0)
            {
                return;
            }

            ubGTs = 0;
            // Glass types at or past this index are the clones made below. Only that tail is
            // searched for an existing "Etc." copy, so originals are never reused as clones.
            uboldGTs = PM.INP.GlassTypes.Count;     // to find all windows with GlassTypeIndex = this value
            i = 0;

            ubWindow = PM.INP.Windows.Count;
            for (i = 0; i < ubWindow; i++)
            {
                Windw = PM.INP.Windows[i];

                if (Windw.IsDoor == false)
                {
                    iSurf = PM.INP.Surfaces[Windw.ParentSurfaceIndex];
                    myGT = PM.INP.GlassTypes[Windw.GlassTypeIndex];

                    // A glass type takes the exposure of the first window that uses it. A later
                    // window with the other exposure gets a clone instead. The clone's name uses
                    // FMT_Ext for exposed and FMT_Int for interior, and the original is renamed to
                    // the opposite suffix.
                    if (iSurf.SType == modEnums.SurfaceType.ExteriorWall || iSurf.SType == modEnums.SurfaceType.UndergroundWall)
                    //*STEP 1A* IF exposed surface, and Exposed GT, then do nothing.
                    //*STEP 1B* IF exposed surface, and Non-Exposed GT, then:
                    //*      * If no "Etc." equivalent GT exists, then
                    //*      * Clone non-exposed GT, add "Etc." to name
                    //*      * Def. wall each points to the new GT
                    //*      * Else
                    //*      * Def. Wall points to the "Etc." equivalent GT
                    //*      * Rename the GT
                    //*STEP 1C* IF exposed GT has NOT been set up yet, then set it as exposed.
                    //*STEP 2A* Further, if the surface is INTERIOR, and Exposed GT, then:
                    //*      * If no (!) "Etc." equivalent GT exists, then
                    //*      * Clone exposed GT, add "Etc." to name
                    //*      * Def. wall each points to the new GT
                    //*      * Else
                    //*      * Def. Wall points to the "Etc." equivalent GT
                    //*      * Rename the GT
                    //*STEP 2B* IF non-exposed GT has NOT been set up yet, then set it as non-exposed
                    {
                        if (myGT.HasBeenSetUp)
                        {
                            if (myGT.IsExposed == false)
                            {
                                // STEP 1B
                                EtcAlreadyExists = false;
                                ubGTs = PM.INP.GlassTypes.Count;

                                if (uboldGTs < ubGTs)	// Scenario ii : "Etc." may already have been created
                                {
                                    EtcAlreadyExists = false;
                                    for (j = uboldGTs; j < ubGTs; j++)
                                    {
                                        // The search compares against the formatted glass type
                                        // name held by the window, which keeps the pre-rename name
                                        // until step 3. Once myGT has been renamed, a later match must still
                                        // find the clone built from its pre-rename name, so the
                                        // naming format and this lookup must stay consistent.
                                        if (PM.INP.GlassTypes[j].Name == modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Ext, Windw.GlassTypeName))
                                        {
                                            Windw.GlassTypeIndex = j;
                                            EtcAlreadyExists = true;
                                        }
                                    }
                                    if (!EtcAlreadyExists)
                                    { // If no "Etc.", create an extra GT
                                        newGT = new DOE_INP_Converter.Classes.clsINPGlassType();
                                        newGT.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Ext, myGT.Name);	// Add " Etc." to end of GT

                                        // Clone old GT
                                        newGT.GTType = myGT.GTType;
                                        newGT.GlassTypeCode = myGT.GlassTypeCode;
                                        newGT.ShadingCoef = myGT.ShadingCoef;
                                        newGT.GlassConductance = myGT.GlassConductance;
                                        newGT.VisTrans = myGT.VisTrans;
                                        newGT.OutsideEmiss = myGT.OutsideEmiss;

                                        // Point the new window at the cloned GT
                                        j = PM.INP.GlassTypes.Count;
                                        PM.INP.GlassTypes.Add(newGT);
                                        Windw.GlassTypeIndex = j;

                                        // Rename the old GT
                                        myGT.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Int, myGT.Name);
                                    }
                                }
                                else        // Scenario i : No GT array change, create first "etc.GT", then point the window at that
                                {
                                    newGT = new DOE_INP_Converter.Classes.clsINPGlassType();
                                    newGT.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Ext, myGT.Name);	// Add " Etc." to end of GT

                                    // Clone old GT
                                    newGT.GTType = myGT.GTType;
                                    newGT.GlassTypeCode = myGT.GlassTypeCode;
                                    newGT.ShadingCoef = myGT.ShadingCoef;
                                    newGT.GlassConductance = myGT.GlassConductance;
                                    newGT.VisTrans = myGT.VisTrans;
                                    newGT.OutsideEmiss = myGT.OutsideEmiss;

                                    // Point the new window at the cloned GT
                                    j = PM.INP.GlassTypes.Count;
                                    PM.INP.GlassTypes.Add(newGT);
                                    Windw.GlassTypeIndex = j;

                                    // Rename the old GT
                                    myGT.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Int, myGT.Name);
                                }
                            }	// End of > If myGT is Exposed
                        }
                        else
                        {
                            myGT.IsExposed = true;
                            myGT.HasBeenSetUp = true;
                        }
                    } ///////////// End of STEP 1A-B-C (If exposed surface)
                    else if (myGT.HasBeenSetUp)
                    {
                        if (myGT.IsExposed == true)
                        {
                            // STEP 2A
                            EtcAlreadyExists = false;
                            ubGTs = PM.INP.GlassTypes.Count;

                            if (uboldGTs < ubGTs)	// Scenario ii : "Etc." may already have been created
                            {
                                EtcAlreadyExists = false;
                                for (j = uboldGTs; j < ubGTs; j++)
                                {
                                    // This branch matches on the window's own GlassTypeName, while
                                    // the clone is named from myGT.Name. These agree only while
                                    // the window's name has not diverged from the glass type's
                                    // name.
                                    if (PM.INP.GlassTypes[j].Name == modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Int, Windw.GlassTypeName))
                                    {
                                        Windw.GlassTypeIndex = j;
                                        EtcAlreadyExists = true;
                                    }
                                }
                                if (!EtcAlreadyExists)
                                { // If no "Etc.", create an extra GT
                                    newGT = new DOE_INP_Converter.Classes.clsINPGlassType();
                                    newGT.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Int, myGT.Name);

                                    // Clone old GT
                                    newGT.GTType = myGT.GTType;
                                    newGT.GlassTypeCode = myGT.GlassTypeCode;
                                    newGT.ShadingCoef = myGT.ShadingCoef;
                                    newGT.GlassConductance = myGT.GlassConductance;
                                    newGT.VisTrans = myGT.VisTrans;
                                    newGT.OutsideEmiss = myGT.OutsideEmiss;

                                    // Point the new window at the cloned GT
                                    j = PM.INP.GlassTypes.Count;
                                    PM.INP.GlassTypes.Add(newGT);
                                    Windw.GlassTypeIndex = j;

                                    // Rename the old GT
                                    myGT.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Ext, myGT.Name);
                                }
                            }
                            else        // Scenario i : No GT array change, create first "etc.GT", then point the window at that
                            {
                                newGT = new DOE_INP_Converter.Classes.clsINPGlassType();
                                newGT.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Int, myGT.Name);

                                // Clone old GT
                                newGT.GTType = myGT.GTType;
                                newGT.GlassTypeCode = myGT.GlassTypeCode;
                                newGT.ShadingCoef = myGT.ShadingCoef;
                                newGT.GlassConductance = myGT.GlassConductance;
                                newGT.VisTrans = myGT.VisTrans;
                                newGT.OutsideEmiss = myGT.OutsideEmiss;

                                // Point the new window at the cloned GT
                                j = PM.INP.GlassTypes.Count;
                                PM.INP.GlassTypes.Add(newGT);
                                Windw.GlassTypeIndex = j;

                                // Rename the old GT
                                myGT.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Ext, myGT.Name);
                            }
                        }	// End of > If myGT is Exposed
                    }
                    else
                    {
                        myGT.HasBeenSetUp = true;
                        myGT.IsExposed = false;         // This does not change EtcAlreadyExists candidates
                    }
                }
            }
            /* STEP 3: ResolveExtraGTs - COMBINE LIKE NEW GTs */

            ubGTs = PM.INP.GlassTypes.Count;

            // Names are refreshed from the final glass type objects only when clones were added.
            // Renames above change GlassTypes entries, and window names would otherwise point at
            // stale names.
            if (uboldGTs < ubGTs)
            {
                for (i = 0; i < ubWindow; i++)
                {
                    if (PM.INP.Windows[i].IsDoor == false)
                    {
                        Windw = PM.INP.Windows[i];
                        myGT = PM.INP.GlassTypes[Windw.GlassTypeIndex];
                        Windw.GlassTypeName = myGT.Name;
                    }
                }
            }
        }

        public static void SetUpINPGlassBEs(DOE_INP_Converter.Classes.clsProjectManager PM)
        {
            DOE_INP_Converter.Classes.clsINPWindow Win;
            DOE_INP_Converter.Classes.clsINPGlassBE GB, newGB;
            bool GBFound;

            int ubW, ubB;
            int i, j;

            ubW = PM.INP.Windows.Count;
            for (i = 0; i < ubW; i++)
            {
                Win = PM.INP.Windows[i];
                // Glass type usage is marked for doors too, so a door's GlassTypeIndex must also
                // be a valid index here.
                PM.INP.GlassTypes[Win.GlassTypeIndex].IsUsed = true;
                if (Win.IsDoor == false)
                {
                    GBFound = false;    // If an INP glass BE is found to match the given window, variable is set to TRUE, index is set

                    ubB = PM.INP.GlassBEs.Count;
                    for (j = 0; j < ubB; j++)
                    {
                        GB = PM.INP.GlassBEs[j];
                        // Glazing elements are shared by windows with the same glass type name and
                        // feature shade index. This runs after SetUpINPFeatureShades so that
                        // FeatureShadeIndex is final.
                        if (WindowAndGBMatch(Win, GB))
                        {
                            Win.GlassBEIndex = j;
                            Win.GlassBEName = GB.Name;
                            if (GB.BEType != TBD.BuildingElementType.NULLELEMENT)		// This glassBE can be used for multiple surface types
                            {
                                if (GB.BEType != BETypeFromINPWindow(PM, Win))
                                {
                                    GB.BEType = TBD.BuildingElementType.NULLELEMENT;
                                }
                            }
                            GBFound = true;
                            break;  // break out of For j
                        }
                    }
                    if (GBFound == false)
                    {
                        // Create a new glass building element called "i_BEI_ShadeInd_GTName"
                        newGB = new DOE_INP_Converter.Classes.clsINPGlassBE();
                        newGB.FSIndex = Win.FeatureShadeIndex;
                        newGB.GTIndex = Win.GlassTypeIndex;
                        newGB.GTName = Win.GlassTypeName;
                        newGB.BEType = BETypeFromINPWindow(PM, Win);

                        if (newGB.FSIndex == -1)
                        {
                            newGB.Name = newGB.GTName;
                        }
                        else
                        {
                            // The shade number in the name is 1-based. An FSIndex of -1 means no
                            // shade and keeps the plain glass type name.
                            newGB.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_AndShade, newGB.GTName, Convert.ToString(newGB.FSIndex + 1));
                        }

                        // Point the window at that glassbe
                        Win.GlassBEIndex = PM.INP.GlassBEs.Count;        // will be index of new glass BE
                        Win.GlassBEName = newGB.Name;
                        PM.INP.GlassBEs.Add(newGB);             // and add the new glass BE
                    }
                }
            }

        }

        public static TBD.BuildingElementType BETypeFromINPWindow(DOE_INP_Converter.Classes.clsProjectManager PM, DOE_INP_Converter.Classes.clsINPWindow window)
        {
            if (window.IsDoor == true)
            {
                return TBD.BuildingElementType.DOORELEMENT;
            }
            else if (PM.INP.Surfaces[window.ParentSurfaceIndex].Tilt < 45)
            {
                return TBD.BuildingElementType.ROOFLIGHT;
            }
            else
            {
                return TBD.BuildingElementType.GLAZING;
            }
        }

        public static void SetUpINPFeatureShades(DOE_INP_Converter.Classes.clsProjectManager PM)
        {
            DOE_INP_Converter.Classes.clsINPWindow Win;
            DOE_INP_Converter.Classes.clsINPFeatureShade FS, newFS;
            bool FSFound;

            int ubWindow, ubFS;
            int i, j;

            ubWindow = PM.INP.Windows.Count;
            for (i = 0; i < ubWindow; i++)
            {
                Win = PM.INP.Windows[i];
                if (Win.IsDoor == false)
                {
                    if (Win.HasFeatureShade)
                    {
                        FSFound = false;    // If an INP feature shade we haven't checked is found to match the given window, variable is set to TRUE, index is set

                        ubFS = PM.INP.FeatureShades.Count;

                        // The loop does not break, so if several shades match, the last one wins.
                        for (j = 0; j < ubFS; j++)
                        {
                            FS = PM.INP.FeatureShades[j];

                            if (WindowAndFSMatch(Win, FS))
                            {
                                FSFound = true;
                                Win.FeatureShadeIndex = j;
                            }
                        }
                        if (FSFound == false)
                        {
                            // Create a new Feature Shade
                            newFS = new DOE_INP_Converter.Classes.clsINPFeatureShade();

                            // The shade type is derived from the depths: an overhang with fins is
                            // Both, an overhang alone is Overhang, and otherwise Fin. The unused
                            // dimension is stored as 1 so that WindowAndFSMatch ignores it for
                            // Overhang and Fin.
                            if (Win.OverhangDepth > 0)
                            {
                                if (Win.LeftFinDepth > 0 || Win.RightFinDepth > 0)
                                {
                                    newFS.ShadeType = modEnums.FeatureShadeType.Both;
                                    newFS.SurfaceHeight = Win.Height;
                                    newFS.SurfaceWidth = Win.Width;
                                }
                                else // Overhang>0, but no fins
                                {
                                    newFS.ShadeType = modEnums.FeatureShadeType.Overhang;	// Want simplistic 1=Overhang, 2=Fin behaviour (Misc section descrip of FS Types)
                                    newFS.SurfaceHeight = Win.Height;
                                    newFS.SurfaceWidth = 1;
                                }
                            }
                            else // Overhang = 0
                            {
                                newFS.ShadeType = modEnums.FeatureShadeType.Fin;	// Want simplistic 1=Overhang, 2=Fin behaviour (Misc section descrip of FS Types)
                                newFS.SurfaceHeight = 1;
                                newFS.SurfaceWidth = Win.Width;
                            }

                            // Point the window at the new feature shade
                            Win.FeatureShadeIndex = PM.INP.FeatureShades.Count;

                            // Copy the window's shade dimensions
                            newFS.LeftFinDepth = Win.LeftFinDepth;
                            newFS.LeftFinOffest = Win.LeftFinOffset;
                            newFS.OverhangDepth = Win.OverhangDepth;
                            newFS.OverhangOffset = Win.OverhangOffset;
                            newFS.RightFinDepth = Win.RightFinDepth;
                            newFS.RightFinOffset = Win.RightFinOffset;
                            PM.INP.FeatureShades.Add(newFS);        // and add the new feature shade
                        }
                    }
                }
            }
        }

        public static bool WindowAndGBMatch(DOE_INP_Converter.Classes.clsINPWindow myWin, DOE_INP_Converter.Classes.clsINPGlassBE myGB)
        {
            if (myGB.FSIndex != myWin.FeatureShadeIndex) { return false; }

            if (myGB.GTName != myWin.GlassTypeName) { return false; }

            return true;
        }

        public static bool WindowAndFSMatch(DOE_INP_Converter.Classes.clsINPWindow myWin, DOE_INP_Converter.Classes.clsINPFeatureShade myFS)
        {

            if (myFS.LeftFinDepth != myWin.LeftFinDepth) { return false; }
            if (myFS.LeftFinOffest != myWin.LeftFinOffset) { return false; }
            if (myFS.OverhangDepth != myWin.OverhangDepth) { return false; }
            if (myFS.OverhangOffset != myWin.OverhangOffset) { return false; }
            if (myFS.RightFinDepth != myWin.RightFinDepth) { return false; }
            if (myFS.RightFinOffset != myWin.RightFinOffset) { return false; }
            // Overhangs compare only window height and fins only width, to 2 decimal places. Both
            // compare height and width exactly.
            if (myFS.ShadeType == modEnums.FeatureShadeType.Overhang)
            {
                if (!modMisc.Within2DP(myFS.SurfaceHeight, myWin.Height)) { return false; }
            }
            else if (myFS.ShadeType == modEnums.FeatureShadeType.Fin)
            {
                if (!modMisc.Within2DP(myFS.SurfaceWidth, myWin.Width)) { return false; }
            }
            else
            {
                if (myFS.SurfaceHeight != myWin.Height) { return false; }
                if (myFS.SurfaceWidth != myWin.Width) { return false; }
            }

            return true;
        }

        // Sets the interior wall type of surfaces that have none yet: no construction means air, otherwise standard unless the U-value is very high
        public static void NonNullIWsToStandard(DOE_INP_Converter.Classes.clsProjectManager PM)
        {
            DOE_INP_Converter.Classes.clsINPSurface surf;
            DOE_INP_Converter.Classes.clsINPConstruction cons;
            int ub;
            int i;

            ub = PM.INP.Surfaces.Count;
            for (i = 0; i < ub; i++)
            {
                surf = PM.INP.Surfaces[i];
                if (surf.IntWallType == modEnums.IntWallType.Unspecified)
                {
                    if (string.IsNullOrEmpty(surf.ConstructionName))
                    {
                        surf.IntWallType = modEnums.IntWallType.Air;
                    }
                    else
                    {
                        // ConstructionIndex must already be resolved, so this must run after
                        // SurfaceConstructionNamesToIndices.
                        cons = PM.INP.Constructions[surf.ConstructionIndex];
                        if (cons.ConsType == modEnums.ConstructionType.Layers)
                        {
                            surf.IntWallType = modEnums.IntWallType.Standard;
                        }
                        else if (cons.UValue < 5.5)
                        {
                            surf.IntWallType = modEnums.IntWallType.Standard;
                        }
                        else
                        {
                            surf.IntWallType = modEnums.IntWallType.Air;
                        }
                    }
                }
            }
        }



        public static int BEIndexFromName(DOE_INP_Converter.Classes.clsProjectManager PM, string myName)
        {
            int ub;
            int i;
            ub = PM.INP.BuildingElements.Count;
            for (i = 0; i < ub; i++)
            {
                if (PM.INP.BuildingElements[i].Name == myName)
                {
                    return i;
                }
            }
            // ErrorAndExit is expected to end the run. The returned 0 only satisfies the compiler
            // and would point at the first element if execution continued.
            modMisc.ErrorAndExit(PM, DOE_INP_Converter.Properties.Strings.FMT_FailedToLocateConstruction, myName, "1112");
            return 0;		// Dummy return value
        }

        public static int ConstructionIndexFromName(DOE_INP_Converter.Classes.clsProjectManager PM, string myName)
        {
            int ub;
            int i;
            ub = PM.INP.Constructions.Count;
            for (i = 0; i < ub; i++)
            {
                if (PM.INP.Constructions[i].Name == myName)
                {
                    return i;
                }
            }
            modMisc.ErrorAndExit(PM, DOE_INP_Converter.Properties.Strings.FMT_FailedToLocateConstruction, myName, "1002");
            return 0;		// Dummy return value
        }

        public static int GlassTypeIndexFromName(DOE_INP_Converter.Classes.clsProjectManager PM, string myName, bool withError)
        {
            int ub;
            int i;
            ub = PM.INP.GlassTypes.Count;
            for (i = 0; i < ub; i++)
            {
                if (PM.INP.GlassTypes[i].Name == myName)
                {
                    return i;
                }
            }
            if (withError)
            {
                modMisc.ErrorAndExit(PM, DOE_INP_Converter.Properties.Strings.FMT_FailedToLocateGlassType, myName, "1003");
            }
            // Returns -1 instead of stopping only when withError is false. Callers must handle
            // that index.
            return -1;		// Dummy return value
        }

        public static int LayerIndexFromName(DOE_INP_Converter.Classes.clsProjectManager PM, string myName)
        {
            int ub;
            int i;
            ub = PM.INP.Layers.Count;
            for (i = 0; i < ub; i++)
            {
                if (PM.INP.Layers[i].Name == myName)
                {
                    return i;
                }
            }
            modMisc.ErrorAndExit(PM, DOE_INP_Converter.Properties.Strings.FMT_FailedToLocateLayer, myName, "1004");
            return 0;		// Dummy return value
        }

        public static int MaterialIndexFromName(DOE_INP_Converter.Classes.clsProjectManager PM, string myName)
        {
            int i;	// This i is used to search PM.INP.Materials
            int ub;
            ub = PM.INP.Materials.Count;
            for (i = 0; i < ub; i++)
            {
                if (PM.INP.Materials[i].Name == myName)
                {
                    return i;
                }
            }

            modLibraries.RetrieveMaterialFromLibrary(PM, myName);
            // ub is the count before the library lookup. The returned index is correct only if
            // RetrieveMaterialFromLibrary appends exactly one material (found or placeholder) at
            // the end.
            return ub;		// Index of the material just added
        }



        // Called to assemble INP.BuildingElements
        public static void SetUpINPBuildingElements(DOE_INP_Converter.Classes.clsProjectManager PM)
        {
            int ub, ubBEs;
            bool BEFound;
            DOE_INP_Converter.Classes.clsINPSurface iSurf;
            DOE_INP_Converter.Classes.clsINPBuildingElement myBE;
            string myConstrName;
            float myOut_Emiss, myIns_ShortAbs;
            int myConstrIndex;
            int i, j;

            // A dummy building element must be created for the dummy floor.
            if (PM.INP.WithDummyFloor)
            {
                DOE_INP_Converter.Classes.clsINPBuildingElement infDummyBE = new DOE_INP_Converter.Classes.clsINPBuildingElement();
                // -789 marks the dummy adiabatic element. Line 699 checks the same marker on a
                // construction's LayersIndex to route adiabatic surfaces to an element found by
                // name.
                infDummyBE.ConstructionIndex = -789;
                infDummyBE.Name = "Dummy Adiabatic Floor";
                infDummyBE.ConstructionName = "Dummy Adiabatic Floor";
                infDummyBE.BEType = TBD.BuildingElementType.INTERNALFLOOR;
                PM.INP.BuildingElements.Add(infDummyBE);
            }

            ////////////// Loop through each surface, make a building element for each
            ub = PM.INP.Surfaces.Count;
            for (i = 0; i < ub; i++)
            {
                iSurf = PM.INP.Surfaces[i];

                // Interior air walls get no building element, so their BuildingElementIndex stays
                // at its default.
                if (iSurf.SType == modEnums.SurfaceType.InteriorWall && iSurf.IntWallType == modEnums.IntWallType.Air)
                {
                    // Don't do anything
                }
                else
                {
                    myConstrName = iSurf.ConstructionName;
                    myOut_Emiss = iSurf.OutsideEmiss;
                    myIns_ShortAbs = iSurf.InsideSolAbs;
                    myConstrIndex = iSurf.ConstructionIndex;

                    // Adiabatic adjacent surfaces are looked up by construction name, which must
                    // equal an existing element name such as the dummy floor's, or the run stops
                    // with error 1112.
                    if (PM.INP.Constructions[myConstrIndex].LayersIndex == -789)     // Detect adiabatic adjacent cell
                    {
                        iSurf.BuildingElementIndex = BEIndexFromName(PM, iSurf.ConstructionName);
                    }
                    else
                    { 
                        ubBEs = PM.INP.BuildingElements.Count;
                        BEFound = false;

                        for (j = 0; j < ubBEs; j++)
                        {
                            myBE = PM.INP.BuildingElements[j];
                            if (myBE.ConstructionIndex == myConstrIndex)
                            {
                                // Elements are shared only when construction, inside solar
                                // absorptance and outside emissivity all match exactly. Float
                                // equality is used, so values differing only by rounding give
                                // separate elements.
                                if (myBE.InsideSolAbs == myIns_ShortAbs)
                                {
                                    if (myBE.OutsideEmiss == myOut_Emiss)
                                    {
                                        BEFound = true;
                                        iSurf.BuildingElementIndex = j;
                                        // A shared element used by surfaces of differing types is
                                        // downgraded to NULLELEMENT, and it stays NULLELEMENT once
                                        // set.
                                        if ((myBE.BEType != TBD.BuildingElementType.NULLELEMENT) && (myBE.BEType != BETypeFromINPSolidSurface(PM, iSurf)))
                                        {		// This BE can be used for multiple surface types
                                            myBE.BEType = TBD.BuildingElementType.NULLELEMENT;
                                        }
                                        break;  // break out of For j
                                    }
                                }
                            }
                        }

                        if (!BEFound)
                        {
                            // Create a new building element
                            myBE = new DOE_INP_Converter.Classes.clsINPBuildingElement();
                            myBE.ConstructionName = myConstrName;
                            myBE.InsideSolAbs = myIns_ShortAbs;
                            myBE.OutsideEmiss = myOut_Emiss;
                            myBE.ConstructionIndex = myConstrIndex;
                            myBE.BEType = BETypeFromINPSolidSurface(PM, iSurf);
                            PM.INP.BuildingElements.Add(myBE);
                            // ubBEs is the count before Add, so it is the new element's index.
                            iSurf.BuildingElementIndex = ubBEs;
                        }
                    }
                }
            }
            ////////////// Loop through each window, selecting doors

            ub = PM.INP.Windows.Count;
            for (i = 0; i < ub; i++)
            {
                if (PM.INP.Windows[i].IsDoor == true)
                {
                    myConstrName = PM.INP.Windows[i].DoorConstrName;
                    // Doors always get fixed optical values, outside emissivity 0.9 and inside
                    // absorptance 0.7, so door elements are deduplicated by construction name
                    // alone.
                    myOut_Emiss = 0.9f;
                    myIns_ShortAbs = 0.7f;
                    ubBEs = PM.INP.BuildingElements.Count;
                    BEFound = false;

                    for (j = 0; j < ubBEs; j++)
                    {
                        myBE = PM.INP.BuildingElements[j];
                        if (myBE.ConstructionName == myConstrName)
                        {
                            if (myBE.InsideSolAbs == myIns_ShortAbs)
                            {
                                if (myBE.OutsideEmiss == myOut_Emiss)
                                {
                                    BEFound = true;
                                    PM.INP.Windows[i].DoorBEIndex = j;
                                    break;  // break out of j loop
                                }
                            }
                        }
                    }

                    if (BEFound == false)
                    {
                        // Create new BE
                        myBE = new DOE_INP_Converter.Classes.clsINPBuildingElement();
                        myBE.ConstructionName = myConstrName;
                        myBE.InsideSolAbs = myIns_ShortAbs;
                        myBE.OutsideEmiss = myOut_Emiss;
                        myBE.ConstructionIndex = ConstructionIndexFromName(PM, myConstrName);
                        PM.INP.BuildingElements.Add(myBE);
                        PM.INP.Windows[i].DoorBEIndex = ubBEs;
                    }
                }
            }
        }

        public static TBD.BuildingElementType BETypeFromINPSolidSurface(DOE_INP_Converter.Classes.clsProjectManager PM, DOE_INP_Converter.Classes.clsINPSurface surf)
        {
            switch (surf.SType)
            {
                case modEnums.SurfaceType.UndergroundWall:
                    // Tilt is in degrees. Below 75 the surface counts as facing up, above 165 as
                    // facing down, and in between as a wall. Interior surfaces use the narrower 45
                    // and 135 thresholds, and both ends become internal floors.
                    if (surf.Tilt < 75)
                    {
                        return TBD.BuildingElementType.UNDERGROUNDCEILING;
                    }
                    else if (surf.Tilt > 165)
                    {
                        return TBD.BuildingElementType.SLABONGRADE;
                    }
                    else
                    { // Default
                        return TBD.BuildingElementType.UNDERGROUNDWALL;
                    }
                case modEnums.SurfaceType.ExteriorWall:
                    if (surf.Tilt < 75)
                    {
                        return TBD.BuildingElementType.ROOFELEMENT;
                    }
                    else if (surf.Tilt > 165)
                    {
                        return TBD.BuildingElementType.EXPOSEDFLOOR;
                    }
                    else
                    { // Default
                        return TBD.BuildingElementType.EXTERNALWALL;
                    }
                case modEnums.SurfaceType.InteriorWall:
                    if (surf.Tilt < 45)
                    {
                        return TBD.BuildingElementType.INTERNALFLOOR;
                    }
                    else if (surf.Tilt > 135)
                    {
                        return TBD.BuildingElementType.INTERNALFLOOR;
                    }
                    else
                    { // Default
                        return TBD.BuildingElementType.INTERNALWALL;
                    }
                default:
                    // Should never get here
                    modMisc.ErrorAndExit(PM, DOE_INP_Converter.Properties.Strings.STR_UnexpectedError, "1111");
                    return TBD.BuildingElementType.NULLELEMENT;	// Dummy assignment (needed to avoid compile error)
            }
        }

        // Must be after BIndex assignment so BIndex can be written to Name
        public static void CreateBuildingElementNames(DOE_INP_Converter.Classes.clsProjectManager PM)
        {
            int ubCs, ubBEs;
            DOE_INP_Converter.Classes.clsINPBuildingElement thisBE;
            int BECount;
            string thisName;

            int i, j;

            ubCs = PM.INP.Constructions.Count;

            ubBEs = PM.INP.BuildingElements.Count;
            for (i = 0; i < ubCs; i++)
            {
                thisName = PM.INP.Constructions[i].Name;
                BECount = 0;

                for (j = 0; j < ubBEs; j++)
                {
                    thisBE = PM.INP.BuildingElements[j];
                    if (thisBE.ConstructionIndex == i)
                    {
                        thisBE.Name = thisName;
                        BECount++;
                        if (BECount > 1)
                        {
                            thisBE.Name += " " + BECount;
                        }
                    }
                }
            }
        }
        #endregion

        #region Constructions from library ///////////////////////////// 2016.11.02
        // Populates the layer material indices w.r.t its name.  If material is not in INP, gets it from the material library, 			// 2016.11.02
        // if it still can't find it, it returns an error.
        public static void LayerMaterialNamesToIndices(DOE_INP_Converter.Classes.clsProjectManager PM)
        {
            DOE_INP_Converter.Classes.clsINPLayer thisLayer;

            int ubLs, ubLMs;
            int i, j;


            ubLs = PM.INP.Layers.Count;
            for (i = 0; i < ubLs; i++)
            {
                thisLayer = PM.INP.Layers[i];
                ubLMs = thisLayer.MaterialName.Count;   ////////////// Which is a list
                for (j = 0; j < ubLMs; j++)
                {
                    // MaterialIndex is grown to match MaterialName, so the two lists stay
                    // index-aligned. Existing entries are overwritten.
                    if (j >= thisLayer.MaterialIndex.Count)
                    {
                        thisLayer.MaterialIndex.Add(-1);
                    }
                    thisLayer.MaterialIndex[j] = MaterialIndexFromName(PM, thisLayer.MaterialName[j]);
                }
            }
        }

        // Populates the Construction layersIndex field with the given construction's layers object index
        public static void ConstructionLayerNamesToIndices(DOE_INP_Converter.Classes.clsProjectManager PM)
        {
            DOE_INP_Converter.Classes.clsINPConstruction thisCons;
            int ubCs;
            int i;

            ubCs = PM.INP.Constructions.Count;
            for (i = 0; i < ubCs; i++)
            {
                thisCons = PM.INP.Constructions[i];
                if (thisCons.ConsType == modEnums.ConstructionType.Layers)
                {
                    thisCons.LayersIndex = LayerIndexFromName(PM, thisCons.LayersName);
                }
            }
        }

        // Populates the INP.Surfaces.ConstructionIndex and INP.Windows.DoorConstrIndex fields w.r.t its construction name
        public static void SurfaceConstructionNamesToIndices(DOE_INP_Converter.Classes.clsProjectManager PM)
        {
            DOE_INP_Converter.Classes.clsINPSurface surf;
            DOE_INP_Converter.Classes.clsINPWindow door;

            int ubSs, ubWs;
            int i;

            ubSs = PM.INP.Surfaces.Count;
            for (i = 0; i < ubSs; i++)
            {
                surf = PM.INP.Surfaces[i];
                // Every surface must name a construction. Unlike NonNullIWsToStandard's air case,
                // an empty name stops the run with error 1005.
                if (string.IsNullOrEmpty(surf.ConstructionName))
                {
                    modMisc.ErrorAndExit(PM, DOE_INP_Converter.Properties.Strings.FMT_NoConstructionNameSpecifiedForSurface, surf.Name, "1005");
                }
                surf.ConstructionIndex = ConstructionIndexFromName(PM, surf.ConstructionName);

            }

            ubWs = PM.INP.Windows.Count;
            for (i = 0; i < ubWs; i++)
            {
                if (PM.INP.Windows[i].IsDoor == true)
                {
                    door = PM.INP.Windows[i];
                    door.DoorConstrIndex = ConstructionIndexFromName(PM, door.DoorConstrName);
                }
            }
        }

        // Coordinates the extraction of glass types using the appropriate library file
        public static void GlassTypeExtractDetails(DOE_INP_Converter.Classes.clsProjectManager PM)
        {
            DOE_INP_Converter.Classes.clsINPGlassType GTi;

            string myLibPath;
            string[] myLibArray;

            int i;
            int ub;


            ub = PM.INP.GlassTypes.Count;
            for (i = 0; i < ub; i++)
            {
                GTi = PM.INP.GlassTypes[i];
                if (GTi.GTType == modEnums.GlassTypeType.GlassTypeCode)
                {
                    string mySubStr;

                    // A code shorter than 4 characters is taken to be missing its pane-count
                    // digit. The code becomes NumPanes*1000 plus the code, for example 2 panes and
                    // "15" give "2015". The fixed code is logged. This depends on the code being
                    // numeric.
                    if ((GTi.GlassTypeCode.Length < 4) && (GTi.NumPanes > 0))
                    {
                        int discrepencyFix = GTi.NumPanes * 1000 + Convert.ToInt32(GTi.GlassTypeCode);
                        modMisc.AddCommentToLogFile(PM, modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_GlassTypeCodeAppearsIncorrect, GTi.GlassTypeCode, GTi.Name, discrepencyFix.ToString()));
                        GTi.GlassTypeCode = Convert.ToString(discrepencyFix);
                    }


                    // Determine the appropriate file to be loaded
                    myLibPath = "";
                    mySubStr = GTi.GlassTypeCode;

                    // The first digit of the code selects the library: 1 single, 2 double, 3 and 4
                    // triple/quadruple. Any other leading character makes the glass type a
                    // placeholder and skips the library lookup. An empty code would throw here.
                    switch (mySubStr.Substring(0, 1))

                    {
                        case "1":
                            myLibPath = "\\single glazing library.txt";
                            break;
                        case "2":
                            myLibPath = "\\double glazing library.txt";
                            break;
                        case "3":
                            myLibPath = "\\triple quadruple glazing library.txt";	// Inclusive of quad
                            break;
                        case "4":
                            myLibPath = "\\triple quadruple glazing library.txt";
                            break;
                        default:
                            GTi.GTType = modEnums.GlassTypeType.Placeholder;
                            continue;
                    }
                    myLibPath = Path.Combine(PM.INP.LibFolderPath, myLibPath.TrimStart('\\'));
                    if (!File.Exists(myLibPath))
                    {
                        modMisc.ErrorAndExit(PM, DOE_INP_Converter.Properties.Strings.FMT_CouldNotLocateLibraryFile, myLibPath, "1006");
                    }

                    // Get the appropriate GT detail lines from the glazing library
                    myLibArray = modLibraries.ReadLibraryToArray(myLibPath);

                    // Retrieve the glass layers from the library
                    RetrieveGTDetailsFromLib(PM, i, myLibArray);
                }
            }
        }

        // Locates the relevenat element in the array, calls GTDataLibToINP
        public static void RetrieveGTDetailsFromLib(DOE_INP_Converter.Classes.clsProjectManager PM, int myGTIndex, string[] myLibArray)
        {
            int j, ub;
            bool foundCode = false;
            string myCode;
            string[] acDetailLine;
            DOE_INP_Converter.Classes.clsINPGlassType myGT = PM.INP.GlassTypes[myGTIndex];

            myCode = myGT.GlassTypeCode;

            ub = myLibArray.Length;
            for (j = 0; j < ub && foundCode == false; j++)
            {
                if (modData.IsBreakOrCommentLine(myLibArray[j]))
                {
                    // A break or comment line marks the start of a record. The next line is the
                    // record header, and the line after that is expected to hold "CODE = ...".
                    // This reads j+1 and j+2 without a bounds check, so the library must not end
                    // on a break line.
                    if (!modData.IsBreakOrCommentLine(myLibArray[j + 1]))
                    {
                        if (myLibArray[j + 1] == "STOP ..")
                        {
                            break;
                        }
                        acDetailLine = myLibArray[j + 2].Split('=');
                        if (acDetailLine.Count() > 1)
                        {
                            acDetailLine = modMisc.RemoveSpaces(acDetailLine);
                            if ((acDetailLine[0] == "CODE") && (acDetailLine[1] == myCode))
                            {
                                // The record is handed over from its header line (j+1), not from
                                // the break line.
                                modLibraries.GTDataLibToINP(PM, myLibArray, j + 1, myGTIndex);
                                foundCode = true;
                                break;
                            }
                        }
                        else { continue; }
                    }
                }

            }

            // A code missing from the library turns the glass type into a placeholder instead of
            // failing, so PanesExtractDetails then skips it.
            if (!foundCode)
            {
                myGT.GTType = modEnums.GlassTypeType.Placeholder;
            }
        }

        // Coordinates the extraction of pane details using the pane library file
        public static void PanesExtractDetails(DOE_INP_Converter.Classes.clsProjectManager PM)
        {
            string myLibPath;
            string[] myLibArray;

            int j, ubj;
            int k;
            int i, ub;

            bool paneFound;
            string thisPane;

            DOE_INP_Converter.Classes.clsINPGlassType thisGT;

            int lastPane;


            myLibPath = Path.Combine(PM.INP.LibFolderPath, "pane library.txt");
            if (!File.Exists(myLibPath))
            {
                modMisc.ErrorAndExit(PM, DOE_INP_Converter.Properties.Strings.FMT_CouldNotLocateLibraryFile, myLibPath, "1007");
            }

            myLibArray = modLibraries.ReadLibraryToArray(myLibPath);


            ub = PM.INP.GlassTypes.Count;
            // lastPane is overwritten for every code-based glass type before use. Its starting
            // value only matters if no branch sets it.
            lastPane = 0;
            for (i = 0; i < ub; i++)
            {
                thisGT = PM.INP.GlassTypes[i];
                if (thisGT.GTType == modEnums.GlassTypeType.GlassTypeCode)
                {
                    // PaneCodes is scanned in order for the first "BLANK" to count panes (1 to 4).
                    // PaneCodes must hold at least four entries and PaneIndices at least NumPanes.
                    if (thisGT.PaneCodes[0] == "BLANK")
                    {       // This should never be called: single/double/triple library will already have been checked
                        modMisc.ErrorAndExit(PM, DOE_INP_Converter.Properties.Strings.FMT_GlassTypeNoPanesSpecified, thisGT.Name, "1008");
                    }
                    else if (thisGT.PaneCodes[1] == "BLANK")
                    {   // There are single layers
                        lastPane = 0;
                        thisGT.NumPanes = 1;
                    }
                    else if (thisGT.PaneCodes[2] == "BLANK")
                    {   // There are double layers
                        lastPane = 1;
                        thisGT.NumPanes = 2;
                    }
                    else if (thisGT.PaneCodes[3] == "BLANK")
                    {   // There are triple layers
                        lastPane = 2;
                        thisGT.NumPanes = 3;
                    }
                    else
                    {	// There are quad layers
                        lastPane = 3;
                        thisGT.NumPanes = 4;
                    }

                    for (j = 0; j <= lastPane; j++)
                    {	// We are going to work with GTi.PaneCodes(j)
                        thisPane = thisGT.PaneCodes[j];
                        paneFound = false;


                        ubj = PM.INP.Panes.Count;
                        for (k = 0; k < ubj && paneFound == false; k++)
                        {
                            if (PM.INP.Panes[k].ID == thisPane)
                            {
                                paneFound = true;
                                thisGT.PaneIndices[j] = k;
                                break;  // Break out of For k
                            }
                        }

                        if (!paneFound)
                        {
                            RetrievePaneDataFromLibrary(PM, thisPane, myLibArray);
                            // After the loop, k equals Panes.Count before the lookup.
                            // RetrievePaneDataFromLibrary always appends exactly one pane (from
                            // the library or a placeholder), so k is the new pane's index. This
                            // only holds while that method adds exactly one pane.
                            thisGT.PaneIndices[j] = k;
                        }
                    }
                }
            }
        }

        // Locates the relevant element in the array, calls PaneDataLibToINP()
        public static void RetrievePaneDataFromLibrary(DOE_INP_Converter.Classes.clsProjectManager PM, string myID, string[] myLibArray)
        {
            int i;
            string[] ar0Split;
            bool found = false;

            for (i = 0; i < myLibArray.Length; i++)
            {
                if (!modData.IsBreakOrCommentLine(myLibArray[i]))
                {
                    // Pane records are '/'-separated with the ID first. The first non-comment line
                    // whose ID matches wins.
                    ar0Split = myLibArray[i].Split('/');
                    if (ar0Split.Count() > 1)
                    {
                        ar0Split = modMisc.RemoveSpaces(ar0Split);
                        if (ar0Split[0] == myID)
                        {
                            found = true;
                            modLibraries.PaneDataLibToINP(PM, ar0Split);
                            break;
                        }
                    }
                }
            }

            if (!found)
            {
                // A missing pane adds a placeholder, keeping the one-pane-per-call rule that
                // PanesExtractDetails depends on.
                AddPlaceholderPane(PM, myID);
                modMisc.AddCommentToLogFile(PM, DOE_INP_Converter.Properties.Strings.FMT_PaneDoesNotExistPlaceholder, myID);
            }
        }

        // Given a gas properties function.  Calculate properties at 10C using the gas name
        public static float GetConvCoeff(DOE_INP_Converter.Classes.clsProjectManager PM, string myGasName, float myGasWidth)
        {
            // Gas properties setup
            double myGasWidthMetres = myGasWidth / 1000f;
            // The gas temperature is taken as 10 C, converted to 283 K, because the Rayleigh
            // number below divides by absolute temperature.
            double myTemp = 273.0 + 10.0;	// Temp of gas filled space (must be Kelvin for density calc)
            double myDeltaT = 15.0 - 0.0;	// DeltaT of glass panes

            // Gas properties at 10C:
            // from library -> density:kg/m3 _ kV:m2/s _ cond:W/mK _ specHeat:J/kgK
            double myGasDensity, myKv, myCond, mySpecHeat;

            switch (myGasName)
            {
                case "Air":
                    myGasDensity = 1.232;
                    myKv = 0.00001761;
                    myCond = 0.02496;
                    mySpecHeat = 1008;
                    break;
                case "Arg":
                    myGasDensity = 1.699;
                    myKv = 0.00002164;
                    myCond = 0.01684;
                    mySpecHeat = 519;
                    break;
                case "Kry":
                    myGasDensity = 3.56;
                    myKv = 0.000024;
                    myCond = 0.0090;
                    mySpecHeat = 245;
                    break;
                default:
                    modMisc.AddCommentToLogFile(PM, DOE_INP_Converter.Properties.Strings.FMT_UnrecognisedGasRecalculate, myGasName);
                    // An unrecognised gas name does not stop the run: it is logged and a fixed
                    // coefficient of 6 is returned instead of a computed one.
                    return 6;	// Via most gases
            }

            // Dimensionless Constants
            double myA = 0.035;
            double myn = 0.38;

            // Dimensionless Groups
            double myPr = myKv * mySpecHeat / myCond;
            // This is the Rayleigh number g*w^3*dT*rho^2/(T*mu^2). The width must be in metres and
            // is cubed, so a 12 mm gap gives 0.012^3 = 1.728e-6 before the other factors.
            double myRa = 9.81 * myGasWidthMetres * myGasWidthMetres * myGasWidthMetres * myDeltaT * myGasDensity * myGasDensity / (myTemp * myKv * myKv);

            // Calc Nu
            double myNu = myA * (Math.Pow(myRa * myPr, myn));

            // Nu never drops below 1 (pure conduction), so hc is at least cond/width. For example,
            // a 12 mm air gap gives at least 0.02496/0.012 ≈ 2.08 W/m2K.
            if (myNu < 1)
            {
                myNu = 1;
            }

            // Calc hc
            return Convert.ToSingle((myNu * myCond) / myGasWidthMetres);
        }

        // Simple pane addition, usually called on the basis of a file lookup failure
        public static void AddPlaceholderPane(DOE_INP_Converter.Classes.clsProjectManager PM, string myPaneID)
        {
            DOE_INP_Converter.Classes.clsINPPane myPane = new DOE_INP_Converter.Classes.clsINPPane();

            //98.AGU	 0	 				    PAINTED GLASS
            //	DN3			(3 mm glass, default settings, low-E, TVis=84./84., Rfac=7., THeat=.0021)
            //	    EPSF(E)=.840	TAU(E)=.837	EPSB(E)=.840	RHOF(E)=.075	RHOB(E)=.080	RflVis=.081  RBckV=.071   Radf=.000612
            myPane.BackEmiss = 0.84F;
            // The placeholder pane's optical values are fixed constants, so every missing pane
            // gets identical properties.
            myPane.BackReflSol = 0.071F;
            myPane.BackReflVis = 0.08F;
            myPane.Conductivity = 0.52F;
            myPane.Description = DOE_INP_Converter.Properties.Strings.LBL_BasedOnPaneNo3;
            myPane.Emiss = 0.84F;
            myPane.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_PlaceholderPaneID, myPaneID);
            myPane.ReflSol = 0.075F;
            myPane.ReflVis = 0.081F;
            myPane.TransSol = 0.837F;
            myPane.TransVis = 0.898F;
            PM.INP.Panes.Add(myPane);
        }

        // Simple material addition, usually called on the basis of a file lookup failure
        public static void AddPlaceholderMaterial(DOE_INP_Converter.Classes.clsProjectManager PM, string myMatName)
        {
            DOE_INP_Converter.Classes.clsINPMaterial myMat = new DOE_INP_Converter.Classes.clsINPMaterial();

            myMat.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Placeholder, myMatName);
            myMat.Description = DOE_INP_Converter.Properties.Strings.LBL_PlaceholderMaterial;
            // A placeholder material is a pure resistance of 0.05 m2K/W, so a missing material
            // still yields a valid layer.
            myMat.Resistance = 0.05F;
            myMat.MType = modEnums.MaterialType.Resistance;

            PM.INP.Materials.Add(myMat);
        }
        #endregion

        // 2016.11.02 - Constructions added to handle additional heat transfer
        #region Resoving additional heat transfer
        public static void ResolveConstructionAddHtTrans(DOE_INP_Converter.Classes.clsProjectManager PM)
        {
            int i = 0;
            int uboldCons, ubCons;
            int j;
            bool EtcAlreadyExists;

            int ubSurfaces, ubWindows;
            DOE_INP_Converter.Classes.clsINPWindow curWindow;
            DOE_INP_Converter.Classes.clsINPConstruction newCons, curCons;
            DOE_INP_Converter.Classes.clsINPSurface iSurf;



            if (PM.INP.AdditionalHeatTransfer == 0)
            {
                return;
            }

            ubCons = 0;
            // Constructions at or past this index are the exposure clones. The original
            // constructions keep their indices, so earlier surface references stay valid.
            uboldCons = PM.INP.Constructions.Count;     // constructions added after this index are new
            i = 0;

            ubSurfaces = PM.INP.Surfaces.Count;
            for (i = 0; i < ubSurfaces; i++)
            {
                iSurf = PM.INP.Surfaces[i];
                curCons = PM.INP.Constructions[iSurf.ConstructionIndex];

                // This applies the same exposure-splitting rule as for glass types, keyed on
                // ExteriorWall/UndergroundWall. The first surface to use a construction fixes its
                // exposure, and surfaces with the other exposure move to a clone.
                if (iSurf.SType == modEnums.SurfaceType.ExteriorWall || iSurf.SType == modEnums.SurfaceType.UndergroundWall)
                //*STEP 1A* IF exposed surface, and Exposed GT, then do nothing.
                //*STEP 1B* IF exposed surface, and Non-Exposed cons, then:
                //*      * If no "Etc." equivalent cons exists, then
                //*      * Clone non-exposed cons, add "Etc." to name
                //*      * Def surface points to the new cons
                //*      * Else
                //*      * Def. surface points to the "Etc." equivalent cons
                //*      * Rename the cons
                //*STEP 1C* IF exposed cons has NOT been set up yet, then set it as exposed.
                //*STEP 2A* Further, if the surface is INTERIOR, and Exposed cons, then:
                //*      * If no (!) "Etc." equivalent cons exists, then
                //*      * Clone exposed cons, add "Etc." to name
                //*      * Def. surface points to the new cons
                //*      * Else
                //*      * Def. Surface points to the "Etc." equivalent cons
                //*      * Rename the cons
                //*STEP 2B* IF non-exposed cons has NOT been set up yet, then set it as non-exposed
                {
                    if (curCons.HasBeenSetUp)
                    {
                        if (curCons.IsExposedOrGround == false)
                        {
                            // STEP 1B
                            EtcAlreadyExists = false;
                            ubCons = PM.INP.Constructions.Count;

                            if (uboldCons < ubCons)	// Scenario ii : "Etc." may already have been created
                            {
                                EtcAlreadyExists = false;
                                for (j = uboldCons; j < ubCons; j++)
                                {
                                    // The match uses the surface's ConstructionName, which still
                                    // holds the pre-rename name because names are refreshed only
                                    // in step 3 below.
                                    if (PM.INP.Constructions[j].Name == modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Ext, iSurf.ConstructionName))
                                    {
                                        iSurf.ConstructionIndex = j;
                                        EtcAlreadyExists = true;
                                    }
                                }
                                if (!EtcAlreadyExists)
                                { // If no "Etc.", create an extra construction
                                    newCons = new DOE_INP_Converter.Classes.clsINPConstruction();
                                    newCons.Absorptance = curCons.Absorptance;
                                    newCons.HasBeenSetUp = true;
                                    newCons.IsExposedOrGround = true;
                                    newCons.LayersIndex = curCons.LayersIndex;
                                    newCons.LayersName = curCons.LayersName;
                                    newCons.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Ext, iSurf.ConstructionName);	// Add " Etc." to end of construction
                                    newCons.ConsType = curCons.ConsType;
                                    newCons.UValue = curCons.UValue;

                                    // Point the new surface at the new construction
                                    j = PM.INP.Constructions.Count;
                                    PM.INP.Constructions.Add(newCons);
                                    iSurf.ConstructionIndex = j;
                                    
                                    // Rename the old construction
                                    curCons.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Int, iSurf.ConstructionName);
                                }
                            }
                            else        // Scenario i : No construction array change, create first "etc.construction", then point the wall at that
                            {
                                newCons = new DOE_INP_Converter.Classes.clsINPConstruction();
                                newCons.Absorptance = curCons.Absorptance;
                                newCons.HasBeenSetUp = true;
                                newCons.IsExposedOrGround = true;
                                newCons.LayersIndex = curCons.LayersIndex;
                                newCons.LayersName = curCons.LayersName;
                                newCons.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Ext, iSurf.ConstructionName);	// Add " Etc." to end of cons
                                newCons.ConsType = curCons.ConsType;
                                newCons.UValue = curCons.UValue;
                                
                                // Point the new surface at the new construction
                                j = PM.INP.Constructions.Count;
                                PM.INP.Constructions.Add(newCons);
                                iSurf.ConstructionIndex = j;
                                
                                // Rename the old construction
                                curCons.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Int, iSurf.ConstructionName);
                            }
                        }	// End of > If curCons is Exposed
                    }
                    else
                    {
                        curCons.IsExposedOrGround = true;
                        curCons.HasBeenSetUp = true;
                    }
                } ///////////// End of STEP 1A-B-C (If exposed surface)
                else if (curCons.HasBeenSetUp)
                {
                    if (curCons.IsExposedOrGround == true)
                    {
                        // STEP 2A
                        EtcAlreadyExists = false;
                        ubCons = PM.INP.Constructions.Count;

                        if (uboldCons < ubCons)	// Scenario ii : "Etc." may already have been created
                        {
                            EtcAlreadyExists = false;
                            for (j = uboldCons; j < ubCons; j++)
                            {
                                if (PM.INP.Constructions[j].Name == modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Int, iSurf.ConstructionName))
                                {
                                    iSurf.ConstructionIndex = j;
                                    EtcAlreadyExists = true;
                                }
                            }
                            if (!EtcAlreadyExists)
                            { // If no "Etc.", create an extra construction
                                newCons = new DOE_INP_Converter.Classes.clsINPConstruction();
                                newCons.Absorptance = curCons.Absorptance;
                                newCons.HasBeenSetUp = true;
                                newCons.IsExposedOrGround = false;
                                newCons.LayersIndex = curCons.LayersIndex;
                                newCons.LayersName = curCons.LayersName;
                                newCons.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Int, iSurf.ConstructionName);
                                newCons.ConsType = curCons.ConsType;
                                newCons.UValue = curCons.UValue;

                                // Point the new surface at the new construction
                                j = PM.INP.Constructions.Count;
                                PM.INP.Constructions.Add(newCons);
                                iSurf.ConstructionIndex = j;

                                // Rename the old construction
                                curCons.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Ext, iSurf.ConstructionName);
                            }
                        }
                        else        // Scenario i : No construction array change, create first "etc.construction", then point the wall at that
                        {
                            newCons = new DOE_INP_Converter.Classes.clsINPConstruction();
                            newCons.Absorptance = curCons.Absorptance;
                            newCons.HasBeenSetUp = true;
                            newCons.IsExposedOrGround = false;
                            newCons.LayersIndex = curCons.LayersIndex;
                            newCons.LayersName = curCons.LayersName;
                            newCons.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Int, iSurf.ConstructionName);
                            newCons.ConsType = curCons.ConsType;
                            newCons.UValue = curCons.UValue;

                            // Point the new surface at the new construction
                            j = PM.INP.Constructions.Count;
                            PM.INP.Constructions.Add(newCons);
                            iSurf.ConstructionIndex = j;

                            // Rename the old construction
                            curCons.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Ext, iSurf.ConstructionName);
                        }
                    }	// End of > If curCons is Exposed
                }
                else
                {
                    curCons.HasBeenSetUp = true;
                    curCons.IsExposedOrGround = false;         // This does not change EtcAlreadyExists candidates
                }
            }

            // Door constructions are processed after surfaces, so a construction shared by a
            // surface and a door keeps the exposure set by the surfaces. Doors take exposure from
            // their parent surface.
            ubWindows = PM.INP.Windows.Count;
            for (i = 0; i < ubWindows; i++)
            {
                if (PM.INP.Windows[i].IsDoor == true)
                {
                    curWindow = PM.INP.Windows[i];
                    curCons = PM.INP.Constructions[curWindow.DoorConstrIndex];
                    iSurf = PM.INP.Surfaces[curWindow.ParentSurfaceIndex];

                    if (iSurf.SType == modEnums.SurfaceType.ExteriorWall || iSurf.SType == modEnums.SurfaceType.UndergroundWall)
                    //*STEP 1A* IF exposed surface, and Exposed GT, then do nothing.
                    //*STEP 1B* IF exposed surface, and Non-Exposed cons, then:
                    //*      * If no "Etc." equivalent cons exists, then
                    //*      * Clone non-exposed cons, add "Etc." to name
                    //*      * Def surface points to the new cons
                    //*      * Else
                    //*      * Def. surface points to the "Etc." equivalent cons
                    //*      * Rename the cons
                    //*STEP 1C* IF exposed cons has NOT been set up yet, then set it as exposed.
                    //*STEP 2A* Further, if the surface is INTERIOR, and Exposed cons, then:
                    //*      * If no (!) "Etc." equivalent cons exists, then
                    //*      * Clone exposed cons, add "Etc." to name
                    //*      * Def. surface points to the new cons
                    //*      * Else
                    //*      * Def. Surface points to the "Etc." equivalent cons
                    //*      * Rename the cons
                    //*STEP 2B* IF non-exposed cons has NOT been set up yet, then set it as non-exposed
                    {
                        if (curCons.HasBeenSetUp)
                        {
                            if (curCons.IsExposedOrGround == false)
                            {
                                // STEP 1B
                                EtcAlreadyExists = false;
                                ubCons = PM.INP.Constructions.Count;

                                if (uboldCons < ubCons)	// Scenario ii : "Etc." may already have been created
                                {
                                    EtcAlreadyExists = false;
                                    for (j = uboldCons; j < ubCons; j++)
                                    {
                                        if (PM.INP.Constructions[j].Name == modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Ext, curWindow.DoorConstrName))
                                        {
                                            curWindow.DoorConstrIndex = j;
                                            EtcAlreadyExists = true;
                                        }
                                    }
                                    if (!EtcAlreadyExists)
                                    { // If no "Etc.", create an extra cons
                                        newCons = new DOE_INP_Converter.Classes.clsINPConstruction();
                                        newCons.Absorptance = curCons.Absorptance;
                                        newCons.HasBeenSetUp = true;
                                        newCons.IsExposedOrGround = true;
                                        newCons.LayersIndex = curCons.LayersIndex;
                                        newCons.LayersName = curCons.LayersName;
                                        // Door clones are named from curCons.Name, which may
                                        // already carry a suffix from an earlier rename. Surface
                                        // clones use the surface's original name.
                                        newCons.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Ext, curCons.Name);
                                        newCons.ConsType = curCons.ConsType;
                                        newCons.UValue = curCons.UValue;

                                        // Point the new window at the new cons
                                        j = PM.INP.Constructions.Count;
                                        PM.INP.Constructions.Add(newCons);
                                        curWindow.DoorConstrIndex = j;

                                        // Rename the old construction
                                        curCons.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Int, curCons.Name);
                                    }
                                }
                                else        // Scenario i : No construction array change, create first Etc, then point the wall at that
                                {
                                    newCons = new DOE_INP_Converter.Classes.clsINPConstruction();
                                    newCons.Absorptance = curCons.Absorptance;
                                    newCons.HasBeenSetUp = true;
                                    newCons.IsExposedOrGround = true;
                                    newCons.LayersIndex = curCons.LayersIndex;
                                    newCons.LayersName = curCons.LayersName;
                                    newCons.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Ext, curCons.Name);
                                    newCons.ConsType = curCons.ConsType;
                                    newCons.UValue = curCons.UValue;

                                    // Point the new window at the new cons
                                    j = PM.INP.Constructions.Count;
                                    PM.INP.Constructions.Add(newCons);
                                    curWindow.DoorConstrIndex = j;

                                    // Rename the old construction
                                    curCons.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Int, curCons.Name);
                                }
                            }	// End of > If curCons is Exposed
                        }
                        else
                        {
                            curCons.IsExposedOrGround = true;
                            curCons.HasBeenSetUp = true;
                        }
                    } ///////////// End of STEP 1A-B-C (If exposed surface)
                    else if (curCons.HasBeenSetUp)
                    {
                        if (curCons.IsExposedOrGround == true)
                        {
                            // STEP 2A
                            EtcAlreadyExists = false;
                            ubCons = PM.INP.Constructions.Count;

                            if (uboldCons < ubCons)	// Scenario ii : "Etc." may already have been created
                            {
                                EtcAlreadyExists = false;
                                for (j = uboldCons; j < ubCons; j++)
                                {
                                    if (PM.INP.Constructions[j].Name == modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Int, curWindow.DoorConstrName))
                                    {
                                        curWindow.DoorConstrIndex = j;
                                        EtcAlreadyExists = true;
                                    }
                                }
                                if (!EtcAlreadyExists)
                                { // If no "Etc.", create an extra cons
                                    newCons = new DOE_INP_Converter.Classes.clsINPConstruction();
                                    newCons.Absorptance = curCons.Absorptance;
                                    newCons.HasBeenSetUp = true;
                                    newCons.IsExposedOrGround = false;
                                    newCons.LayersIndex = curCons.LayersIndex;
                                    newCons.LayersName = curCons.LayersName;
                                    newCons.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Int, curWindow.DoorConstrName);
                                    newCons.ConsType = curCons.ConsType;
                                    newCons.UValue = curCons.UValue;

                                    // Point the new window at the new cons
                                    j = PM.INP.Constructions.Count;		// ub of array, new index
                                    PM.INP.Constructions.Add(newCons);
                                    curWindow.DoorConstrIndex = j;

                                    // Rename the old construction
                                    curCons.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Ext, curWindow.DoorConstrName);
                                }
                            }
                            else        // Scenario i : No construction array change, create first "etc.Cons", then point the wall at that
                            {
                                newCons = new DOE_INP_Converter.Classes.clsINPConstruction();
                                newCons.Absorptance = curCons.Absorptance;
                                newCons.HasBeenSetUp = true;
                                newCons.IsExposedOrGround = false;
                                newCons.LayersIndex = curCons.LayersIndex;
                                newCons.LayersName = curCons.LayersName;
                                newCons.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Int, curWindow.DoorConstrName);
                                newCons.ConsType = curCons.ConsType;
                                newCons.UValue = curCons.UValue;

                                // Point the new window at the new cons
                                j = PM.INP.Constructions.Count;		// ub of array, new index
                                PM.INP.Constructions.Add(newCons);
                                curWindow.DoorConstrIndex = j;

                                // Rename the old construction
                                curCons.Name = modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_Ext, curWindow.DoorConstrName);
                            }
                        }	// End of > If curCons is Exposed
                    }
                    else
                    {
                        curCons.HasBeenSetUp = true;
                        curCons.IsExposedOrGround = false;         // This does not change EtcAlreadyExists candidates
                    }
                }
            }

            /* STEP 3: ResolveExtraConstructions - COMBINE LIKE NEW Constructions */

            ubCons = PM.INP.Constructions.Count;

            // Surface and door construction names are resynced to the final objects, because later
            // steps look up by name (BEIndexFromName, ConstructionIndexFromName).
            if (uboldCons < ubCons)
            {
                for (i = 0; i < ubSurfaces; i++)
                {
                    iSurf = PM.INP.Surfaces[i];
                    curCons = PM.INP.Constructions[iSurf.ConstructionIndex];
                    iSurf.ConstructionName = curCons.Name;
                }

                for (i = 0; i < ubWindows; i++)
                {
                    if (PM.INP.Windows[i].IsDoor == true)
                    {
                        curWindow = PM.INP.Windows[i];
                        curCons = PM.INP.Constructions[curWindow.DoorConstrIndex];
                        curWindow.DoorConstrName = curCons.Name;
                    }
                }
            }
        }

        /// <summary>
        /// After a duplicate is removed, both loops restart by recursion because ubLayers and the
        /// indices are now stale. Layers count as equal when their material names and thicknesses
        /// match in order. Only Constructions.LayersName is retargeted, so LayersIndex values must
        /// be recomputed afterwards.
        /// </summary>
        public static void ResolveRedundantLayers(DOE_INP_Converter.Classes.clsProjectManager PM)
        {
            int ubLayers = PM.INP.Layers.Count;
            for(int i=0; i<ubLayers;i++)
            {
                DOE_INP_Converter.Classes.clsINPLayer L1 = PM.INP.Layers[i];
                for (int j = (i + 1); j < ubLayers; j++)
                {
                    DOE_INP_Converter.Classes.clsINPLayer L2 = PM.INP.Layers[j];
                    if (L2.MaterialName.Count == L1.MaterialName.Count)
                    {
                        bool different = false;
                        for (int k = 0; k < L1.MaterialName.Count; k++)
                        {
                            if (L1.MaterialName[k] != L2.MaterialName[k]) { different = true; break; }
                            // Thicknesses is indexed in step with MaterialName and is assumed to
                            // be at least as long.
                            if (L1.Thicknesses[k] != L2.Thicknesses[k]) { different = true; break; }
                        }
                        if (!different)
                        {
                            for (int k = 0; k < PM.INP.Constructions.Count; k++)
                            {
                                DOE_INP_Converter.Classes.clsINPConstruction construct = PM.INP.Constructions[k];
                                if (construct.LayersName == L2.Name) { construct.LayersName = L1.Name; }
                            }
                            PM.INP.Layers.RemoveAt(j);
                            ResolveRedundantLayers(PM);
                            return;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// U-value constructions merge on exactly equal UValue and Absorptance, and layered ones
        /// merge on the same LayersName. Only surface ConstructionName is rewritten: construction
        /// indices and door names are left as they are, so this must run before name-to-index
        /// resolution.
        /// </summary>
        public static void ResolveRedundantConstructions(DOE_INP_Converter.Classes.clsProjectManager PM)
        {
            int ubConstructions = PM.INP.Constructions.Count;
            for (int i = 0; i < ubConstructions; i++)
            {
                DOE_INP_Converter.Classes.clsINPConstruction C1 = PM.INP.Constructions[i];
                if (C1.ConsType == modEnums.ConstructionType.UValue)
                {
                    for (int j = (i + 1); j < ubConstructions; j++)
                    {
                        DOE_INP_Converter.Classes.clsINPConstruction C2 = PM.INP.Constructions[j];
                        if (C2.ConsType == modEnums.ConstructionType.UValue)
                        {
                            if ((C1.UValue == C2.UValue) && (C1.Absorptance == C2.Absorptance))
                            {
                                for (int k = 0; k < PM.INP.Surfaces.Count; k++)
                                {
                                    DOE_INP_Converter.Classes.clsINPSurface surf = PM.INP.Surfaces[k];
                                    if (surf.ConstructionName == C2.Name) { surf.ConstructionName = C1.Name; }
                                }
                                PM.INP.Constructions.RemoveAt(j);
                                // The recursion restarts the whole scan after each removal, so the
                                // cost grows roughly with the cube of the construction count.
                                ResolveRedundantConstructions(PM);
                                return;
                            }
                        }
                    }
                }
            }
            for (int i = 0; i < ubConstructions; i++)
            {
                DOE_INP_Converter.Classes.clsINPConstruction C1 = PM.INP.Constructions[i];
                if (C1.ConsType == modEnums.ConstructionType.Layers)
                {
                    for (int j = (i + 1); j < ubConstructions; j++)
                    {
                        DOE_INP_Converter.Classes.clsINPConstruction C2 = PM.INP.Constructions[j];
                        if (C2.ConsType == modEnums.ConstructionType.Layers)
                        {
                            if ((C1.LayersName == C2.LayersName))
                            {
                                for (int k = 0; k < PM.INP.Surfaces.Count; k++)
                                {
                                    DOE_INP_Converter.Classes.clsINPSurface surf = PM.INP.Surfaces[k];
                                    if (surf.ConstructionName == C2.Name) { surf.ConstructionName = C1.Name; }
                                }
                                PM.INP.Constructions.RemoveAt(j);
                                ResolveRedundantConstructions(PM);
                                return;
                            }
                        }
                    }
                }
            }
        }

        #endregion
    }
}
