/*
 * Holds one space's size, activity, zone and thermostat links as indices into the project's lists,
 * plus the indices of the surfaces it owns. CopyInfo moves a subset of these values from one space
 * to another. FindLowestWallZ searches the project's whole surface list for the vertical walls
 * that belong to or link to this space and returns their lowest Z.
 */
using System.Collections.Generic;

namespace DOE_INP_Converter.Classes
{
    public class clsINPSpace
    {
        public string Name { get; set; }
        public string ActivityDescr { get; set; }
        public int ActivityIndex { get; set; }
        public float Area { get; set; }
        public float BaseAzimuth { get; set; }
        public float ExposedPerimeter { get; set; }
        public float FacadeLength { get; set; }
        public int FloorMultiplier { get; set; }
        public string GUID { get; set; }
        public float Height { get; set; }
        public int ICIndex { get; set; }
        public bool IsPlenum { get; set; }
        public string LocationName { get; set; }
        public int ParentFloorIndex { get; set; }
        public int PolygonIndex { get; set; }
        public string PolygonName { get; set; }
        public float SourcePower { get; set; }
        public List<int> SurfaceIndices { get; }
        public float TotalFloorHeight { get; set; }
        public bool UsePolygon { get; set; }
        public float Volume { get; set; }
        public float XCoord { get; set; }
        public float YCoord { get; set; }
        public float ZCoord { get; set; }
        public int ZoneINPIndex { get; set; }
        public int ThermostatIndexLL { get; set; }
        public int ThermostatIndexUL { get; set; }
        public int GainsIndex { get; set; }
        public bool AdjustedFloor { get; set; }
        public bool AdjustedCeiling { get; set; }

        public List<string> SubGUIDS { get; }

        /// <summary>
        /// ParentFloorIndex and ActivityIndex start at -1 rather than 0, so a fresh space does not
        /// point at the first floor or activity; every other index starts at 0.
        /// </summary>
        public clsINPSpace()
        {
            SurfaceIndices = new List<int>();
            SubGUIDS = new List<string>();
            UsePolygon = false;
            ParentFloorIndex = -1;
            LocationName = "";
            ActivityIndex = -1;
        }

        /// <summary>
        /// Copies only sizes, activity, gains, thermostat, zone and parent-floor values; the name,
        /// GUID, coordinates, heights, polygon fields and surface indices of this space are left as
        /// they were.
        /// </summary>
        public void CopyInfo(clsINPSpace sp)
        {
            Area = sp.Area;
            Volume = sp.Volume;
            FacadeLength = sp.FacadeLength;
            ExposedPerimeter = sp.ExposedPerimeter;
            ActivityDescr = sp.ActivityDescr;
            ActivityIndex = sp.ActivityIndex;
            GainsIndex = sp.GainsIndex;
            ThermostatIndexLL = sp.ThermostatIndexLL;
            ThermostatIndexUL = sp.ThermostatIndexUL;
            ZoneINPIndex = sp.ZoneINPIndex;
            ParentFloorIndex = sp.ParentFloorIndex;
        }

        /// <summary>
        /// Returns 0 when no wall qualifies.
        /// </summary>
        public float FindLowestWallZ(clsProjectManager PM)
        {
            bool firstFound = false;
            float lowestZ = 0;

            for (int i = 0; i < PM.INP.Surfaces.Count; i++)
            {
                clsINPSurface sf = PM.INP.Surfaces[i];
                // Matches by reference, so a surface counts only when its parent or linked space
                // is this very instance. ParentSpace is evaluated for every surface in the
                // project, so each surface needs a valid ParentSpaceIndex.
                if (sf.ParentSpace(PM) == this || sf.LinkSpace(PM) == this)
                {
                    if (sf.Tilt == 90 && sf.NumGeomPoints > 0)
                    {
                        // The first qualifying wall seeds the minimum. Walls whose lowest points
                        // are 3 and 0.5 give 0.5, and a single wall at 3 gives 3 rather than the
                        // starting 0.
                        if (!firstFound)
                        {
                            lowestZ = sf.LowestZ();
                        }
                        else if (sf.LowestZ() < lowestZ)
                        {
                            lowestZ = sf.LowestZ();
                        }
                        firstFound = true;
                    }
                }
            }

            return lowestZ;
        }
    }
}
