/*
 * Builds a Tas3D model from the parsed INP project and saves it to a file, then can export that
 * file to TBD. CreateGeometry runs in a fixed order: building elements, then grouping of windows
 * into shared glazing types with unique names, then zones in space order, then surfaces and
 * openings through an IDF import object. GlazingHelpers in the project is the shared state: it is
 * filled and renamed before surfaces are added, and RetrieveTas3DWindowType later looks window
 * types up in it. Zone lookups assume zone N is space N-1, which holds only because existing zones
 * are deleted first.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using DOE_INP_Converter.Classes;
using DOE_INP_Converter.Properties;

using TAS3D;
namespace DOE_INP_Converter
{
    public static class modTas3DFile
    {
        public static void CreateGeometry(clsProjectManager PM, string path)
        {
            int i;

            T3DDocument TheDoc = new T3DDocument();
            TheDoc.Create();
            TAS3D.Building BuildingObj = TheDoc.Building;

            // The new building's GUID is stored on the project manager.
            PM.GUID3D = BuildingObj.GUID;

            List<TAS3D.Element> BuildingElementObjects = new List<TAS3D.Element>();
            i = 1;
            foreach (clsINPBuildingElement BE in PM.INP.BuildingElements)
            {
                if (BE.Name != Strings.LBL_Null)
                {
                    // i counts only the elements actually added, so skipped null-named elements do
                    // not use up a colour.
                    TAS3D.Element NewEl = BuildingObj.AddElement(BE.Name, modMisc.ColourCycle(i++), BE.ThicknessM(PM));


                    BuildingElementObjects.Add(NewEl);

                    NewEl.description = "Imported from INP";
                    NewEl.BEType = (int)modEnums.EnumsBETypeTBDtoTas3D(BE.BEType);

                    NewEl.ground = BE.isGround();
                }
            }

            // Each window either matches an existing helper or adds a new one, so the list ends up
            // with one helper per distinct glazing.
            foreach (clsINPWindow FS in PM.INP.Windows)
            {
                CheckForGlazingMatch(PM.INP.GlazingHelpers, MakeTestGH(PM, FS));
            }
            // Names must be final before AddWindow, because NameToExport becomes the Tas3D window
            // type name.
            RenameGlazingHelpers(PM.INP.GlazingHelpers);
            foreach (GlazingHelper GH in PM.INP.GlazingHelpers)
            {
                // Opening size in metres is the larger of 1 m and four frame widths: a 50 mm frame
                // gives max(1000, 200)/1000 = 1.0, a 300 mm frame gives 1.2.
                float pt = (float)(Math.Max(1000, GH.FrameThicknessMM * 4) / 1000);

                var WindowObj = BuildingObj.AddWindow(GH.NameToExport, 5, 16711680, pt, pt, 1);
                WindowObj.frameWidth = GH.FrameThicknessMM / 1000d;

                // Kept on the helper so RetrieveTas3DWindowType can hand this type to each
                // opening.
                GH.WT = WindowObj;
            }

            // Clearing every zone and zone set makes the zones added below take indices 1, 2, ...
            // in the same order as PM.INP.Spaces.
            while (BuildingObj.GetZone(1) != null)
                BuildingObj.GetZone(1).Delete();
            while (BuildingObj.GetZoneSet(1) != null)
                BuildingObj.GetZoneSet(1).Delete();

            var ZoneSetObj = BuildingObj.AddZoneSet("INP Zones", "Imported from IDF", 0);

            i = 1;
            foreach (clsINPSpace SP in PM.INP.Spaces)
            {
                var zoneObj = ZoneSetObj.AddZone();
                zoneObj.name = SP.Name;
                zoneObj.colour = modMisc.ColourCycle(i++);
            }

            // Created on first use and shared by every air-link surface.
            Element AirLink = null;

            TAS3D.WrImportIDF ImportObj = TheDoc.CreateIDFImport();

            foreach (clsINPSurface SU in PM.INP.Surfaces)
            {
                // Surfaces skipped here also skip their windows, because openings are added only
                // inside this block.
                if (SU.NumGeomPoints != 0 && !SU.RoofsToOmit(PM))
                {
                    // Space indices are 0-based and Tas3D zone indices 1-based.
                    int TAS3DZoneIndex = SU.ParentSpaceIndex + 1;
                    TAS3D.Zone TAS3DZoneObj = BuildingObj.GetZone(TAS3DZoneIndex);
                    double[,] surfaceCoordArray = SU.Tas3DInputArray(PM);

                    TAS3D.Element ConstructionTypeObj = null;
                    if (SU.IsAirLink())
                    {
                        if (AirLink == null)
                            AirLink = CreateNullElement(BuildingObj);
                        ConstructionTypeObj = AirLink;
                    }
                    else
                    {
                        // BuildingElementIndex is used as a 1-based position in
                        // BuildingElementObjects.
                        ConstructionTypeObj = BuildingElementObjects[SU.BuildingElementIndex - 1];
                    }

                    // Any surface type other than 0, 1, 3 or 4 gets no surface added, though its
                    // windows are still added below.
                    switch (SU.TBDSurfaceType(PM))
                    {
                        case 0:
                        case 1:
                            ImportObj.AddSurface(TAS3DZoneObj, ConstructionTypeObj, false, false, surfaceCoordArray);
                            break;

                        case 3:
                            // Internal surfaces link the parent zone and the zone of
                            // LinkSpaceIndex, both shifted to 1-based.
                            int adjacentZoneIndex = SU.LinkSpaceIndex + 1;
                            TAS3D.Zone TAS3DAdjacentZoneObj = BuildingObj.GetZone(adjacentZoneIndex);
                            ImportObj.AddInternalSurface(TAS3DZoneObj, TAS3DAdjacentZoneObj, ConstructionTypeObj, false, surfaceCoordArray);
                            break;

                        case 4: //Ceilings - Import them all as 'exposed' so they are kept for TBD as ceilings.
                            ImportObj.AddSurface(TAS3DZoneObj, ConstructionTypeObj, false, true, surfaceCoordArray);
                            break;
                    }

                    //now generate windows. They cannot be assigned/imported to any other surface type
                    foreach(int FSi in SU.WindowIndices)
                    {
                        var ws = PM.INP.Windows[FSi];
                        double[,] windowCoordArray = ws.Tas3DInputArray();
                        ImportObj.AddOpening(RetrieveTas3DWindowType(PM, ws), windowCoordArray);
                    }
                }
            }

            // For TBD runs, each glazing type also gets a building element named after the
            // exported window name plus "-pane", carrying the INP pane name and shade index.
            if (PM.DoTBD)
            {
                foreach (GlazingHelper GH in PM.INP.GlazingHelpers)
                {
                    //make new building element
                    var BE = new clsINPBuildingElement();
                    BE.Name = GH.NameToExport + "-pane";
                    BE.ConstructionName = GH.NamePaneINP;
                    BE.ConstructionIndex = -789;

                    BE.FeatureShadeIndex = GH.FeatureShadeIndex;

                    PM.INP.BuildingElements.Add(BE);
                }
            }

                // The model is built only after every surface and opening has been queued on the
                // import object.
                ImportObj.CreateImportedModel();
            TheDoc.SetUseBEWidths(false);

            TheDoc.Save(path);

            TheDoc.Close();

            // The COM document is released after closing.
            EDSL.Controls.FileAccess.ClearCOMObject(TheDoc);
        }

        /// <summary>
        /// Creates a building element for an AirLink, of 0 thickness
        /// </summary>
        /// <param name="build"></param>
        /// <returns></returns>
        private static Element CreateNullElement(Building build)
        {
            // Zero-thickness element flagged as ghost, used for surfaces that are air links.
            var el = build.AddElement("Air", 0, 0);
            el.ghost = true;
            return el;
        }

        private static window RetrieveTas3DWindowType(clsProjectManager PM, clsINPWindow fs)
        {
            // A fresh helper is built from the window and the first stored helper that Match
            // accepts supplies the window type.
            return RetrieveGlazingMatch(PM.INP.GlazingHelpers, MakeTestGH(PM, fs)).WT;
        }

        /// <summary>
        /// Match compares pane name, frame thickness within 2.5 mm, absorptivity and conductivity
        /// within 0.1, shade index, and exposure only when additional heat transfer is on; a helper
        /// that matches nothing is added as a new glazing.
        /// </summary>
        private static void CheckForGlazingMatch(List<GlazingHelper> ghs, GlazingHelper testGH)
        {
            foreach(GlazingHelper gh in ghs)
            {
                if(gh.Match(testGH))
                {
                    return;
                }
            }

            ghs.Add(testGH);
        }

        private static GlazingHelper RetrieveGlazingMatch(List<GlazingHelper> ghs, GlazingHelper testGH)
        {
            foreach (GlazingHelper gh in ghs)
            {
                if (gh.Match(testGH))
                {
                    return gh;
                }
            }

            return null;
        }

        private static GlazingHelper MakeTestGH(clsProjectManager PM, clsINPWindow fs)
        {
            return new GlazingHelper(fs.PaneNameForGlazingHelper(), fs.FrameWidth*1000, fs.FrameAbs, fs.FrameConductivity, fs.Exposed(PM), (PM.INP.AdditionalHeatTransfer > 0), fs.IsDoor, fs.UsefulFeatureShadeIndex(PM));
        }
        /// <summary>
        /// A marker suffix and a "_@NUM@_" separator keep generated names apart from real pane
        /// names during counting; both are stripped afterwards.
        /// </summary>
        private static void RenameGlazingHelpers(List<GlazingHelper> ghs)
        {
            foreach (GlazingHelper gh in ghs)
            {
                // Counts the helpers already named with this base; the current helper still holds
                // its default name, so it does not count itself.
                int matchCount = 0;
                string baseName = gh.NamePaneINP;
                if (gh.FeatureShadeIndex != -1)
                {
                    baseName = modMisc.FmtStr(Strings.FMT_AndShade, baseName, (gh.FeatureShadeIndex + 1).ToString());
                }
                baseName += "#T#A#S#I#N#P";

                foreach (GlazingHelper gh2 in ghs)
                {
                    if (StringWithoutTrailingNumber(gh2.NameToExport) == baseName)
                    {
                        matchCount++;
                    }
                }

                if (matchCount > 0)
                {
                    // Three helpers with base P are named P, P_@NUM@_2 and P_@NUM@_3 in list
                    // order, which end up as P, P 2 and P 3.
                    gh.NameToExport = baseName + "_@NUM@_" + (matchCount + 1);
                }
                else
                {
                    gh.NameToExport = baseName;
                }
            }

            foreach (GlazingHelper gh in ghs)
            {
                gh.NameToExport = gh.NameToExport.Replace("_@NUM@_", " ");
                gh.NameToExport = gh.NameToExport.Replace("#T#A#S#I#N#P", "");
            }
        }

        /// <summary>
        /// For a name with one "_@NUM@_" followed by an integer, returns the part before it, so
        /// "P_@NUM@_2" gives "P"; names without the separator, or with a non-numeric tail, come
        /// back unchanged.
        /// </summary>
        private static string StringWithoutTrailingNumber(string os)
        {
            //number is split by _@NUM@_X
            var splt = os.Split(new string[] { "_@NUM@_" }, StringSplitOptions.None);
            if (splt.Count() == 1)
            {
                return os;
            }
            else
            {
                int numPartCount = splt.Count() - 1;
                int dummy;
                if (int.TryParse(splt[numPartCount], out dummy))
                {
                    //good to proceed. Remove number part
                    numPartCount--;
                }
                else
                {
                    return os;
                }

                //reform and return
                string re = splt[0];

                for (int i = 1; i < numPartCount; i++)
                {
                    re += " " + splt[i];
                }

                return re;
            }
        }
        /// <summary>
        /// Opens the saved Tas3D file, exports it to the TBD path and saves the Tas3D file again
        /// before releasing the COM document.
        /// </summary>
        public static void Export3DtoTBD(string tas3Dpath, string tbdPath)
        {
            TAS3D.T3DDocument TheDoc = new TAS3D.T3DDocument();
            TheDoc.Open(tas3Dpath);

            TheDoc.Export(0, 0, 0, 1, 1, 1, tbdPath, 0);

            TheDoc.Save(tas3Dpath);

            EDSL.Controls.FileAccess.ClearCOMObject(TheDoc);
        }
    }
}
