/*
 * Loads an NPOData project from a file path and exposes parts of it. These are the climate zone,
 * the proposed and baseline file paths keyed by a short run name, and the lighting wizard's
 * method, year, building type and per-zone space types. NPOImport must be called first and must
 * return true; close and every getter read the project it loaded.
 */
using System;
using System.Collections.Generic;
using NPOData;
using System.Windows.Forms;
using System.IO;

namespace LEEDSpreadsheetTool
{
    public class NPOImporter
    {
        string filePath;
        Project npoDoc;
        public NPOData.ClimateZone ClimateZone;
        public NPOImporter(string filePath)
        {
            this.filePath = filePath;
        }
        /// <summary>
        /// Returns false instead of throwing, both when the file is not openable and when any
        /// exception occurs. On the not-openable path, npoDoc stays the fresh empty Project rather
        /// than null.
        /// </summary>
        public bool NPOImport()
        {
            npoDoc = new Project();
            try
            {
                if (!npoDoc.CheckFileOpenable(filePath))
                    return false;
                // OpenProject returns the loaded Project, which replaces the empty instance used
                // only to make the check and open calls.
                npoDoc = npoDoc.OpenProject(filePath);
                ClimateZone = npoDoc.myProject.ClimateZone;

                return true;
            }

            catch (Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// Throws NullReferenceException if NPOImport was never called, because npoDoc is only
        /// assigned there.
        /// </summary>
        public void close()
        {
            npoDoc.CloseProject();
        }
        public Project proj()
        {
            return npoDoc;
        }

        /// <summary>
        /// Keys are a fixed prefix plus the file's extension, including its dot. For example,
        /// proposed file "C:\runs\model.idf" gets key "Proposed.idf". Dictionary.Add throws
        /// ArgumentException on a duplicate key, so two files in one list with the same extension,
        /// or both with no extension, make this method throw.
        /// </summary>
        public Dictionary<string, string> getNpoFilePaths()
        {
            Dictionary<string, string> npoFilePaths = new Dictionary<string, string>();

            foreach (FileDetails f in npoDoc.ProposedFiles)
            {
                string fileName = "Proposed" + (Path.GetExtension(f.FilePath));
                npoFilePaths.Add(fileName, f.FilePath);
            }

            foreach (FileDetails f in npoDoc.Baseline0Files)
            {
                string fileName = ("Baseline0") + (Path.GetExtension(f.FilePath));
                npoFilePaths.Add(fileName, f.FilePath);
            }
            foreach (FileDetails f in npoDoc.Baseline90Files)
            {
                string fileName = "Baseline90" + (Path.GetExtension(f.FilePath));
                npoFilePaths.Add(fileName, f.FilePath);
            }
            foreach (FileDetails f in npoDoc.Baseline180Files)
            {
                string fileName = "Baseline180" + (Path.GetExtension(f.FilePath));
                npoFilePaths.Add(fileName, f.FilePath);
            }
            foreach (FileDetails f in npoDoc.Baseline270Files)
            {
                string fileName = ("Baseline270") + (Path.GetExtension(f.FilePath));
                npoFilePaths.Add(fileName, f.FilePath);
            }

            return npoFilePaths;
        }

        public LightingMethod getLightingCalculationMethod()
        {
            return npoDoc.WzdLighting.Method;
        }
        public regYear getLeedRegulationYear()
        {
            return npoDoc.WzdLighting.RegYear;
        }
        /// <summary>
        /// Keyed by zone GUID, so a repeated GUID makes Add throw ArgumentException.
        /// </summary>
        public Dictionary<string, SpaceTypeWrapper> getSpaceLightingType()
        {
            Dictionary<string, SpaceTypeWrapper> spaceTypeDict = new Dictionary<string, SpaceTypeWrapper>();

            for (int i = 0; i < npoDoc.WzdLighting.Zones.Count; i++)
            {
                spaceTypeDict.Add(npoDoc.WzdLighting.Zones[i].GUID, npoDoc.WzdLighting.Zones[i].SpaceType);
            }

            return spaceTypeDict;
        }
        public LightingBuildingType getBuildingLightingType()
        {
            return npoDoc.WzdLighting.Building.BuildingType;
        }
    }
}
