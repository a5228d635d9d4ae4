/*
 * Models one building surface: its type, construction and thermal values, and its outline as
 * parallel X, Y and Z lists whose used length is NumGeomPoints. Spaces, windows and other items
 * are linked by integer index and resolved through the project manager passed to methods such as
 * ParentSpace and LinkSpace. The type tests (IsLink, IsAdiabatic) feed both TBDSurfaceType and the
 * winding check that decides whether Tas3DInputArray reverses the point order. The remaining
 * helpers shift, resize, measure and export the outline.
 */
using System.Collections.Generic;

namespace DOE_INP_Converter.Classes
{
    public class clsINPSurface
    {
        public string Name { get; set; }
        public float Area { get; set; }
        public float Azimuth { get; set; }
        public int BuildingElementIndex { get; set; }
        public int ConstructionIndex { get; set; }
        public string ConstructionName { get; set; }
        public bool FileDefinedXY { get; set; }
        public bool FileDefinedZ { get; set; }
        public float Height { get; set; }
        public float InsideSolAbs { get; set; }
        public modEnums.IntWallType IntWallType { get; set; }
        /// <summary>
        /// LinkSpaceIndex and ParentSpaceIndex start at -1 in both constructors. LinkSpace treats
        /// -1 as no link, while ParentSpace indexes the list directly and needs a valid value.
        /// </summary>
        public int LinkSpaceIndex { get; set; } = -1;
        public string LinkSpaceName { get; set; }
        public string LocationName { get; set; }
        public int NumGeomPoints { get; set; }
        public float OutsideEmiss { get; set; }
        public int ParentSpaceIndex { get; set; } = -1;
        public float PlanPerimeter { get; set; }
        public int PolygonIndex { get; set; }
        public string PolygonName { get; set; }
        public float TasAltitude { get; set; }
        public float Tilt { get; set; }
        public modEnums.SurfaceType SType { get; set; }
        public bool UsePolygon { get; set; }
        public float Width { get; set; }
        public List<int> WindowIndices { get; }
        public List<float> X { get; }
        public float XCoord { get; set; }
        public List<float> Y { get; }
        public float YCoord { get; set; }
        public List<float> Z { get; }
        public float ZCoord { get; set; }
        public bool Adjusted { get; set; }

        /// <summary>
        /// A new surface starts vertical (Tilt 90), with unspecified type and wall kind, empty
        /// coordinate lists, Area -1 and empty name strings.
        /// </summary>
        public clsINPSurface()
        {
            WindowIndices = new List<int>();
            X = new List<float>();
            Y = new List<float>();
            Z = new List<float>();
            ConstructionName = "";
            LinkSpaceName = "";
            LocationName = "";
            PolygonName = "";
            IntWallType = modEnums.IntWallType.Unspecified;
            SType = modEnums.SurfaceType.Unspecified;
            Area = -1;
            InsideSolAbs = 0.7f;
            OutsideEmiss = 0.9f;
            PolygonIndex = -1;
            Tilt = 90;
            UsePolygon = false;
        }

        /// <summary>
        /// Copies type, thermal, size and coordinate values. The X, Y and Z lists are rebuilt
        /// element by element, so the copy can be edited without touching the source. Name,
        /// location, polygon, link and parent fields and window indices are not copied: the two
        /// index fields stay -1, the name strings stay null and WindowIndices stays empty.
        /// </summary>
        public clsINPSurface(clsINPSurface toCopy)
        {
            WindowIndices = new List<int>();
            X = new List<float>();
            Y = new List<float>();
            Z = new List<float>();

            Area = toCopy.Area;
            Azimuth = toCopy.Azimuth;
            BuildingElementIndex = toCopy.BuildingElementIndex;
            ConstructionIndex = toCopy.ConstructionIndex;
            ConstructionName = toCopy.ConstructionName;
            Height = toCopy.Height;
            InsideSolAbs = toCopy.InsideSolAbs;
            IntWallType = toCopy.IntWallType;
            NumGeomPoints = toCopy.NumGeomPoints;
            OutsideEmiss = toCopy.OutsideEmiss;
            PlanPerimeter = toCopy.PlanPerimeter;
            TasAltitude = toCopy.TasAltitude;
            Tilt = toCopy.Tilt;
            SType = toCopy.SType;
            Width = toCopy.Width;

            for (int i = 0; i < toCopy.X.Count; i++)
            {
                X.Add(toCopy.X[i]);
            }

            XCoord = toCopy.XCoord;

            for (int i = 0; i < toCopy.Y.Count; i++)
            {
                Y.Add(toCopy.Y[i]);
            }

            YCoord = toCopy.YCoord;

            for (int i = 0; i < toCopy.Z.Count; i++)
            {
                Z.Add(toCopy.Z[i]);
            }

            ZCoord = toCopy.ZCoord;
            Adjusted = toCopy.Adjusted;
        }

        /// <summary>
        /// Raises TasAltitude and every Z value by Adjust and leaves X and Y alone; an Adjust of
        /// 2.5 turns Z values 0 and 3 into 2.5 and 5.5.
        /// </summary>
        public void VerticalAdjust(float Adjust)
        {
            TasAltitude += Adjust;

            for (int c = 0; c < Z.Count; c++)
            {
                Z[c] += Adjust;
            }
        }

        /// <summary>
        /// Resizes the three coordinate lists together and assumes each one currently holds
        /// NumGeomPoints entries.
        /// </summary>
        public void SetNumGeomPoints(int num)
        {
            int d = num - NumGeomPoints;

            // Growing appends zero points at the end.
            while (d > 0)
            {
                X.Add(0);
                Y.Add(0);
                Z.Add(0);
                d -= 1;
            }

            // Shrinking removes points from the front, so going from 5 points to 3 keeps the old
            // points 2, 3 and 4.
            while (d < 0)
            {
                X.RemoveAt(0);
                Y.RemoveAt(0);
                Z.RemoveAt(0);
                d += 1;
            }

            NumGeomPoints = num;
        }

        /// <summary>
        /// Adds the plan length of each edge from point 0 to point NumGeomPoints - 1, then the
        /// closing edge back to point 0; Z is ignored.
        /// </summary>
        public void CalcPlanPerimeter()
        {
            if (X.Count == 0)
            {
                PlanPerimeter = 0;
                return;
            }

            float length = 0f;
            float dx, dy;

            for (int c = 1; c < NumGeomPoints; c++)
            {
                dx = X[c] - X[c - 1];
                dy = Y[c] - Y[c - 1];

                length += modMisc.Hypot(dx, dy);
            }

            // This is the closing edge. For the square (0,0), (10,0), (10,10), (0,10), the loop
            // adds three sides of 10 and this step adds the fourth, giving 40 when Hypot returns
            // plain length.
            dx = X[NumGeomPoints - 1] - X[0];
            dy = Y[NumGeomPoints - 1] - Y[0];

            length += modMisc.Hypot(dx, dy);
            PlanPerimeter = length;
        }

        /// <summary>
        /// Any interior wall whose kind is not Adiabatic counts as a link, including Air and
        /// Unspecified. IsLink and IsAdiabatic therefore split interior walls between them, and
        /// every air link is also a link.
        /// </summary>
        public bool IsLink()
        {
            if (SType != modEnums.SurfaceType.InteriorWall)
            {
                return false;
            }
            if (IntWallType == modEnums.IntWallType.Adiabatic)
            {
                return false;
            }
            return true;
        }

        public bool IsAdiabatic()
        {
            if (SType != modEnums.SurfaceType.InteriorWall)
            {
                return false;
            }
            if (IntWallType != modEnums.IntWallType.Adiabatic)
            {
                return false;
            }
            return true;
        }

        public bool IsAirLink()
        {
            if (SType != modEnums.SurfaceType.InteriorWall)
            {
                return false;
            }
            if (IntWallType != modEnums.IntWallType.Air)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Only link surfaces are checked. Those with Tilt 0 or 360 need reversing when the winding
        /// check returns 1, and those with Tilt 180 need it when the check does not return 1; any
        /// other tilt gives false.
        /// </summary>
        public bool IsInternalFloorCeilingNeedsFlipping3DImport(clsProjectManager PM)
        {
            if (!IsLink())
            {
                return false;
            }

            if (Tilt == 0 | Tilt == 360)
            {
                if (modGeometry.CheckWindingIsClockwise(PM, XYCoords(), true) == 1)
                {
                    return true;
                }
            }
            else if (Tilt == 180)
            {
                if (modGeometry.CheckWindingIsClockwise(PM, XYCoords(), true) != 1)
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Copies the first NumGeomPoints X and Y values into a 2-by-N array, with X in row 0 and Y
        /// in row 1; the lists must hold at least that many entries.
        /// </summary>
        public float[,] XYCoords()
        {
            float[,] coords = new float[2, NumGeomPoints];

            for (int i = 0; i < NumGeomPoints; i++)
            {
                coords[0, i] = X[i];
                coords[1, i] = Y[i];
            }

            return coords;
        }

        public clsINPSpace ParentSpace(clsProjectManager PM)
        {
            return PM.INP.Spaces[ParentSpaceIndex];
        }

        public clsINPSpace LinkSpace(clsProjectManager PM)
        {
            if (LinkSpaceIndex == -1)
            {
                return null;
            }
            else
            {
                return PM.INP.Spaces[LinkSpaceIndex];
            }
        }

        /// <summary>
        /// Builds a 3-by-N array of X, Y and Z for each point, and returns it in reversed point
        /// order when IsInternalFloorCeilingNeedsFlipping3DImport says so.
        /// </summary>
        public double[,] Tas3DInputArray(clsProjectManager PM)
        {
            double[,] coords = new double[3, NumGeomPoints];

            for (int c = 0; c < NumGeomPoints; c++)
            {
                coords[0, c] = X[c];
                coords[1, c] = Y[c];
                coords[2, c] = Z[c];
            }

            if (IsInternalFloorCeilingNeedsFlipping3DImport(PM))
            {
                return ReverseCoords(coords);
            }

            return coords;
        }

        /// <summary>
        /// Column c of the result takes column N-1-c of the input, so four points in order 0,1,2,3
        /// come out as 3,2,1,0. GetUpperBound(1) + 1 is the column count.
        /// </summary>
        private static double[,] ReverseCoords(double[,] oldcoords)
        {
            double[,] newcoords = new double[3, oldcoords.GetUpperBound(1) + 1];

            for (int c = 0; c <= oldcoords.GetUpperBound(1); c++)
            {
                int k = oldcoords.GetUpperBound(1) - c;
                newcoords[0, c] = oldcoords[0, k];
                newcoords[1, c] = oldcoords[1, k];
                newcoords[2, c] = oldcoords[2, k];
            }

            return newcoords;
        }

        /// <summary>
        /// The order of tests matters. The adiabatic and link tests run before the switch, so
        /// interior walls are mapped by wall kind. Every other surface goes by SType, and an
        /// unlisted type calls ErrorAndExit with an unexpected-error message and returns -1 if
        /// control comes back.
        /// </summary>
        public int TBDSurfaceType(clsProjectManager PM)
        {
            if (IsAdiabatic())
            {
                return (int)TBD.Constants.TSurfaceType.tstAdiabatic;
            }

            if (IsLink())
            {
                return (int)TBD.Constants.TSurfaceType.tstLink;
            }

            switch (SType)
            {
                case modEnums.SurfaceType.ExteriorWall:
                    return (int)TBD.Constants.TSurfaceType.tstExternalWall;
                case modEnums.SurfaceType.InteriorWall:
                    return (int)TBD.Constants.TSurfaceType.tstInteriorWall;
                case modEnums.SurfaceType.UndergroundWall:
                    return (int)TBD.Constants.TSurfaceType.tstUndergroundWall;
                default:
                    modMisc.ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1113");
                    return -1;
            }
        }

        /// <summary>
        /// Returns 0 for a surface with no points; otherwise returns the smallest of the first
        /// NumGeomPoints Z values.
        /// </summary>
        public float LowestZ()
        {
            if (NumGeomPoints == 0)
            {
                return 0;
            }

            float MinZ = Z[0];

            for (int c = 1; c < NumGeomPoints; c++)
            {
                if (Z[c] < MinZ)
                {
                    MinZ = Z[c];
                }
            }

            return MinZ;
        }

        /// <summary>
        /// True only for a surface with Tilt 0, type ExteriorWall and a parent space whose
        /// FloorMultiplier is above 1; a multiplier of 3 gives true and 1 gives false.
        /// </summary>
        public bool RoofsToOmit(clsProjectManager PM)
        {
            if (Tilt != 0)
            {
                return false;
            }

            if (SType != modEnums.SurfaceType.ExteriorWall)
            {
                return false;
            }

            if (ParentSpace(PM).FloorMultiplier <= 1)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// With more than one floor, the Multiplier of the parent space's floor decides, which
        /// needs that space's ParentFloorIndex set (it starts at -1). With one floor or none, the
        /// space's own FloorMultiplier decides.
        /// </summary>
        public bool OnMultiFloor(clsProjectManager PM)
        {
            if (PM.INP.Floors.Count > 1)
            {
                return PM.INP.Floors[ParentSpace(PM).ParentFloorIndex].Multiplier > 1;
            }
            else
            {
                return ParentSpace(PM).FloorMultiplier > 1;
            }
        }

        /// <summary>
        /// Applies the same test to the linked space, so LinkSpaceIndex must not be -1, or
        /// LinkSpace returns null.
        /// </summary>
        public bool LinksMultiFloor(clsProjectManager PM)
        {
            if (PM.INP.Floors.Count > 1)
            {
                return PM.INP.Floors[LinkSpace(PM).ParentFloorIndex].Multiplier > 1;
            }
            else
            {
                return LinkSpace(PM).FloorMultiplier > 1;
            }
        }

        public int NumWindows()
        {
            return WindowIndices.Count;
        }
    }
}
