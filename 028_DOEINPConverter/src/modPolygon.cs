using System;
using static DOE_INP_Converter.modMisc;
using DOE_INP_Converter.Classes;
using System.Collections.Generic;

namespace DOE_INP_Converter
{
    /// <summary>
    /// Helpers that turn relative polygon data into absolute geometry. Polygon widths, azimuths and
    /// plan areas must exist before surface and space geometry are derived from them.
    /// </summary>
    static class modPolygon
    {
        // Purpose: Handles the conversion of INP polygons from INP6, which uses
        // relative coordinates, to INP7-IDF which uses absolute coordinates.
        // Converts relative to absolute coordinates on floors, spaces and surfaces.
        // Also:
        //      - finds the indices of the polygons for each floor, surface
        //      and space so we don't have to search for the right one in the list each time
        //      - computes the surface widths and heights (which are
        //      sometimes undefined if they are defined in a polygon)
        //      - computes the widths of the polygon lines and azimuths of those polygon lines
        //          the azimuths make calculating base azimuths of surfaces easy
        //      - computes space and surface base azimuths

        public static string LocationNameForSurface(clsProjectManager PM, string myString)
        {
            // the polygon uses names like space-west to locate polygons on floors

            if (myString == "TOP" | myString == "BOTTOM")
            {
                return myString;
            }

            // Domino surface names pass through unchanged, like TOP and BOTTOM.
            if (myString == "BACK" | myString == "RIGHT" |
                myString == "FRONT" | myString == "LEFT") // these are for dominoes
            {
                return myString;
            }

            // Strips the six-character "SPACE-" prefix, so "SPACE-NORTH" becomes "NORTH", which is
            // then matched against polygon vertex names.
            if (myString.StartsWith("SPACE-"))
            {
                myString = myString.Remove(0, 6);
            }
            else
            {
                // If ErrorAndExit returns, the name is passed on unchanged.
                ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1072");
            }

            return myString;
        }

        public static string LocationNameForSpace(clsProjectManager PM, string myString)
        {
            // the polygon uses names like floor-name to locate polygons on spaces

            if (myString.StartsWith("FLOOR-"))
            {
                // Strips the six-character "FLOOR-" prefix before the name is matched against the
                // floor polygon's vertex names.
                myString = myString.Remove(0, 6);
            }
            else
            {
                ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1073");
            }

            return myString;
        }

        /// <summary>
        /// This needs PolygonIndex on every polygon surface, the per-edge Width and Azimuth lists,
        /// and each space's BaseAzimuth to be set first. Otherwise the lookups below index empty
        /// lists or use an unrotated azimuth.
        /// </summary>
        public static void SurfaceGeomFromPolygons(clsProjectManager PM)
        {
            // sets the width, height and coordinates of each surface based
            // on the polygon names and locations for surfaces that use polygons

            int SurfaceCount, PolyIndex, PolyVertexCount;
            clsINPSurface MySurface;
            clsINPPolygon MyPolygon;
            clsINPSpace MySpace;
            float MaxX, MinX, MaxY, MinY;

            SurfaceCount = PM.INP.Surfaces.Count;

            for (int surfaceIndex = 0; surfaceIndex < SurfaceCount; surfaceIndex++)
            {
                if (PM.INP.Surfaces[surfaceIndex].UsePolygon)
                {
                    MySurface = PM.INP.Surfaces[surfaceIndex];
                    MyPolygon = PM.INP.Polygons[MySurface.PolygonIndex];

                    if (!string.IsNullOrEmpty(MySurface.LocationName))// surface uses keyword name
                    {

                        // A TOP surface is always forced horizontal. A BOTTOM surface is flipped
                        // to 180 only when it was left at 90, so other tilts are kept.
                        if (MySurface.LocationName == "TOP")
                        {
                            MySurface.Tilt = 0;
                        }
                        else if (MySurface.LocationName == "BOTTOM")
                        {
                            if (MySurface.Tilt == 90)
                            {
                                MySurface.Tilt = 180;
                            }
                        }
                        else
                        {
                            // Any other location names a polygon edge, so the surface is a
                            // vertical wall as high as its space. The floor's SpaceHeight is used
                            // when the space height is zero or negative.
                            MySurface.Tilt = 90;

                            MySpace = MySurface.ParentSpace(PM);
                            if (MySpace.Height > 0)
                            {
                                MySurface.Height = MySpace.Height;
                            }
                            else
                            {
                                MySurface.Height = PM.INP.Floors[MySpace.ParentFloorIndex].SpaceHeight;
                            }

                            // The vertex index also selects the edge that starts at that vertex,
                            // so Width, start point and Azimuth all describe the same wall.
                            PolyIndex = IndexFromPolyLocationName(PM, MyPolygon, MySurface.LocationName);
                            MySurface.Width = MyPolygon.Width[PolyIndex];

                            MySurface.XCoord = MyPolygon.Vertices[PolyIndex].X;
                            MySurface.YCoord = MyPolygon.Vertices[PolyIndex].Y;
                            // The edge azimuth is turned by the space's base azimuth and wrapped
                            // into 0 to 360. For example, 270 + 180 = 450 becomes 90. A single
                            // wrap covers sums between -360 and 720.
                            MySurface.Azimuth = MyPolygon.Azimuth[PolyIndex] + MySpace.BaseAzimuth;
                            if (MySurface.Azimuth >= 360)
                            {
                                MySurface.Azimuth -= 360;
                            }

                            if (MySurface.Azimuth < 0)
                            {
                                MySurface.Azimuth += 360;
                            }

                        }
                    }
                    else if (!string.IsNullOrEmpty(MySurface.PolygonName))
                    {
                        // surface uses polygon name, i.e. space.polygon-name
                        MaxX = MinX = MyPolygon.Vertices[0].X;
                        MaxY = MinY = MyPolygon.Vertices[0].Y;
                        PolyVertexCount = MyPolygon.Vertices.Count;
                        for (int j = 1; j < PolyVertexCount; j++)
                        {
                            if (MyPolygon.Vertices[j].X > MaxX)
                            {
                                MaxX = MyPolygon.Vertices[j].X;
                            }

                            if (MyPolygon.Vertices[j].X < MinX)
                            {
                                MinX = MyPolygon.Vertices[j].X;
                            }

                            if (MyPolygon.Vertices[j].Y > MaxY)
                            {
                                MaxY = MyPolygon.Vertices[j].Y;
                            }

                            if (MyPolygon.Vertices[j].Y < MinY)
                            {
                                MinY = MyPolygon.Vertices[j].Y;
                            }
                        }

                        MySurface.Width = MaxX - MinX;
                        MySurface.Height = MaxY - MinY;
                        MySurface.Height = MySurface.Height * DegSin(MySurface.Tilt);
                    }
                    else
                    {
                        ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1074");
                    }
                }
            }

        }

        /// <summary>
        /// Returns the first vertex whose name matches. If ErrorAndExit returns after no match, 0
        /// is returned.
        /// </summary>
        public static int IndexFromPolyLocationName(clsProjectManager PM, clsINPPolygon myPolygon, string myLocationName)
        {
            int VertexCount = myPolygon.Vertices.Count;

            for (int i = 0; i < VertexCount; i++)
                if (myPolygon.Vertices[i].Name == myLocationName)
                {
                    return i;
                }

            ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1075");
            return 0;
        }

        public static void WidthsAzimuthsForPolygons(clsProjectManager PM)
        {
            for (int i = 0; i < PM.INP.Polygons.Count; i++)
                CalcPolygonWidthsAzimuths(PM, i);
        }

        /// <summary>
        /// Appends one width and one azimuth per vertex, so calling this twice for a polygon
        /// doubles its lists and breaks the index match with Vertices. Edge i runs from vertex i to
        /// vertex i+1, and the last edge closes back to vertex 0.
        /// </summary>
        public static void CalcPolygonWidthsAzimuths(clsProjectManager PM, int myPolyIndex)
        {
            clsINPVertex v1, v2;
            clsINPPolygon myPolygon = PM.INP.Polygons[myPolyIndex];
            float myDeltaX, myDeltaY;
            float myAzimuth = 0;

            int vertexCount = myPolygon.Vertices.Count;

            for (var vertexIndex = 0; vertexIndex < vertexCount; vertexIndex++)
            {
                v1 = myPolygon.Vertices[vertexIndex];

                if (vertexIndex == vertexCount - 1)
                    v2 = myPolygon.Vertices[0];
                else
                    v2 = myPolygon.Vertices[vertexIndex + 1];

                // For example, an edge from (0,0) to (3,4) has width 5.
                myDeltaX = v2.X - v1.X;
                myDeltaY = v2.Y - v1.Y;
                myPolygon.Width.Add(Hypot(myDeltaX, myDeltaY));

                // compute azimuth
                if (myDeltaY == 0)
                {
                    if (myDeltaX > 0)
                    {
                        myAzimuth = 180;
                    }
                    else if (myDeltaX < 0)
                    {
                        myAzimuth = 0;
                    }
                    else
                    {
                        ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1076");
                    }
                }
                else
                {
                    // For example, an edge from (0,0) to (0,10) gives 0 + 90 = 90, and one from
                    // (0,10) to (0,0) gives 0 + 270 = 270. Results stay in the range 0 to 360.
                    myAzimuth = DegArcTan(myDeltaX / myDeltaY);
                    if (myDeltaY < 0)
                    {
                        myAzimuth += 270;
                    }
                    else
                    {
                        myAzimuth += 90;
                    }
                }

                // Maps a result that reaches exactly 360 back to 0, so the range check below
                // holds.
                if (myAzimuth == 360 & myDeltaY < 0)
                {
                    myAzimuth = 0;
                }

                if (myAzimuth >= 360 | myAzimuth < 0)
                {
                    ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1077");
                }
                myPolygon.Azimuth.Add(myAzimuth);
            }

        }

        /// <summary>
        /// Quads use the two-triangle split. Every other vertex count goes through ear pruning.
        /// </summary>
        public static void PlanAreaForPolygons(clsProjectManager PM)
        {
            for (int i = 0; i < PM.INP.Polygons.Count; i++)
            {
                if (PM.INP.Polygons[i].Vertices.Count == 4)
                {
                    PM.INP.Polygons[i].PlanArea = PlanAreaQuadPolygon(PM.INP.Polygons[i]);
                }
                else // not a quad so we have to do something weird
                {
                    PM.INP.Polygons[i].PlanArea = AreaFromComplexPoly(PM, PM.INP.Polygons[i]);
                }
            }

        }

        /// <summary>
        /// Each diagonal splits the quad two ways. In a concave quad one split counts area outside
        /// the shape, so the smaller sum is taken. For the square (0,0),(10,0),(10,10),(0,10), both
        /// splits give 100.
        /// </summary>
        public static float PlanAreaQuadPolygon(clsINPPolygon myPolygon)
        {
            // converts the polygon to two triangles to determine the plan area
            // Any "butterfly" will be misapplied here
            // Here we are using vertices 1,2 & 3 for one triangle and 1,3, & 4 for the other

            clsINPVertex v1 = myPolygon.Vertices[0];
            clsINPVertex v2 = myPolygon.Vertices[1];
            clsINPVertex v3 = myPolygon.Vertices[2];
            clsINPVertex v4 = myPolygon.Vertices[3];

            float area1, area2, minArea;

            // first configuration
            float partArea1 = TriangleAreaFromVertices(v1, v2, v3);
            float partArea2 = TriangleAreaFromVertices(v1, v3, v4);
            area1 = partArea1 + partArea2;

            // second configuration
            partArea1 = TriangleAreaFromVertices(v1, v2, v4);
            partArea2 = TriangleAreaFromVertices(v2, v3, v4);
            area2 = partArea1 + partArea2;

            // select smaller area (probably not needed)
            minArea = area2;
            if (area2 > area1)
                minArea = area1;

            return minArea;
        }

        /// <summary>
        /// Half the shoelace cross sum, made positive so vertex order does not matter. For example,
        /// (0,0),(4,0),(0,3) gives 0.5 * 12 = 6.
        /// </summary>
        public static float TriangleAreaFromVertices(clsINPVertex v1, clsINPVertex v2, clsINPVertex v3)
        {
            float x1 = v1.X;
            float x2 = v2.X;
            float x3 = v3.X;
            float y1 = v1.Y;
            float y2 = v2.Y;
            float y3 = v3.Y;

            float p1 = x1 * (y2 - y3);
            float p2 = x2 * (y3 - y1);
            float p3 = x3 * (y1 - y2);
            float area = (float)0.5 * (p1 + p2 + p3);

            if (-area > area) // prevents area being negative as a result of transform 
            {
                return -area;
            }
            else
            {
                return area;
            }

        }

        /// <summary>
        /// Area always follows the polygon, so PlanAreaForPolygons must run first. A volume already
        /// set to a nonzero value is kept. Otherwise volume is area times the space height, or
        /// times the floor's SpaceHeight when the space height is not positive.
        /// </summary>
        public static void SpaceAreaVolsFromPolygon(clsProjectManager PM)
        {
            // sets the space area and volume to polygon area * height
            int SpaceCount;

            clsINPSpace myspace;
            clsINPPolygon MyPolygon;

            SpaceCount = PM.INP.Spaces.Count;

            for (int SpaceIndex = 0; SpaceIndex < SpaceCount; SpaceIndex++)
            {
                myspace = PM.INP.Spaces[SpaceIndex];
                if (myspace.UsePolygon)
                {
                    MyPolygon = PM.INP.Polygons[myspace.PolygonIndex];
                    myspace.Area = MyPolygon.PlanArea;

                    if (myspace.Volume == 0)
                    {
                        if (myspace.Height > 0)
                        {
                            myspace.Volume = myspace.Area * myspace.Height;
                        }
                        else
                        {
                            if (myspace.ParentFloorIndex == -1)
                            {
                                ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1078");
                            }

                            myspace.Volume = MyPolygon.PlanArea * PM.INP.Floors[myspace.ParentFloorIndex].SpaceHeight;
                        }

                    }
                }
            }

        }

        public static void SpacePolygonNamesToIndices(clsProjectManager PM)
        {
            // this sets the PolygonIndex value for  each space based on the polygon name of that space
            int SpaceCount;
            clsINPSpace MySpace;

            SpaceCount = PM.INP.Spaces.Count;

            for (int spaceIndex = 0; spaceIndex < SpaceCount; spaceIndex++)
            {
                MySpace = PM.INP.Spaces[spaceIndex];
                if (MySpace.UsePolygon)
                {
                    // A space polygon that cannot be found is an error. A floor polygon that
                    // cannot be found is only logged and dropped.
                    MySpace.PolygonIndex = PolygonIndexFromName(PM, MySpace.PolygonName);
                    if (MySpace.PolygonIndex == -1)
                    {
                        ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1079");
                    }
                }
            }

        }

        public static void FloorPolygonNamesToIndices(clsProjectManager PM)
        {
            // this sets the PolygonIndex value for each floor based on the polygon name of that floor

            clsINPFloor MyFloor;

            int floorCount = PM.INP.Floors.Count;

            for (int floorIndex = 0; floorIndex < floorCount; floorIndex++)
            {
                MyFloor = PM.INP.Floors[floorIndex];
                if (MyFloor.UsePolygon)
                {
                    MyFloor.PolygonIndex = PolygonIndexFromName(PM, MyFloor.PolygonName);
                    if (MyFloor.PolygonIndex == -1)
                    {
                        MyFloor.UsePolygon = false;
                        AddCommentToLogFile(PM, Properties.Strings.FMT_FailedFindFloorPolygonAssumedNone, MyFloor.PolygonName, MyFloor.Name);
                    }
                }
            }

        }

        /// <summary>
        /// Tries an exact name match first, then the zero-padded form from
        /// CorrectEcotectWrongPolygonNames. A match found that way is logged.
        /// </summary>
        public static int PolygonIndexFromName(clsProjectManager PM, string myName)
        {
            // can return -1 if name not found

            int polygonCount = PM.INP.Polygons.Count;
            string myPolyID;

            for (var myIndex = 0; myIndex < polygonCount; myIndex++)
            {
                if (PM.INP.Polygons[myIndex].Name == myName)
                    return myIndex;
            }

            if (myName.Split(':').Length == 0)
            {
                ErrorAndExit(PM, Properties.Strings.FMT_FailedToFindPolygonCalledX, myName, "1080");
            }

            myPolyID = CorrectEcotectWrongPolygonNames(myName);
            for (var myIndex = 0; myIndex < polygonCount; myIndex++)
            {
                if (PM.INP.Polygons[myIndex].Name == myPolyID)
                {
                    AddCommentToLogFile(PM, Properties.Strings.FMT_FailedFindPolygonAssumedSimilar, myName, myPolyID);
                    return myIndex;
                }
            }

            return -1;
        }

        /// <summary>
        /// Only the last colon-separated part gets a leading "0". A name with no colon gets "0" in
        /// front of the whole name.
        /// </summary>
        public static string CorrectEcotectWrongPolygonNames(string myString)
        {
            // ensures the polygon id is in the right place in the name so we can find it in a list
            // e.g. Building:Space-x:Floor-x:5 is wrong and converted to Building:Space-x:Floor-x:05
            string[] parts;

            parts = myString.Split(':');

            string myResult = "";
            for (var myIndex = 0; myIndex < parts.Length - 1; myIndex++)
            {
                myResult = myResult + parts[myIndex] + ":";
            }

            myResult = myResult + "0" + parts[parts.Length - 1];
            return myResult;
        }

        /// <summary>
        /// Needs floor and space PolygonIndex and the polygon azimuths to be set first. Coordinates
        /// are rotated by the floor azimuth. At 90 degrees, a point (10,0) becomes (0,-10).
        /// </summary>
        public static void SpaceBaseAzimuths(clsProjectManager PM)
        {
            // set the base azimuth for all spaces, which requires a polygon
            // also sets the x & y coordinates of a space based on polygon location and floor azimuth

            int floorIndex;
            int floorCount = PM.INP.Floors.Count;
            int SpaceCount = PM.INP.Spaces.Count;
            float myAzimuth, myX, myY;
            clsINPSpace MySpace;
            clsINPFloor MyFloor;
            clsINPPolygon MyPolygon;

            for (int spaceIndex = 0; spaceIndex < SpaceCount; spaceIndex++)
            {
                MySpace = PM.INP.Spaces[spaceIndex];
                if (MySpace.UsePolygon)
                {
                    if (!string.IsNullOrEmpty(MySpace.LocationName))
                    {
                        floorIndex = MySpace.ParentFloorIndex;
                        MyFloor = PM.INP.Floors[floorIndex];
                        MyPolygon = PM.INP.Polygons[MyFloor.PolygonIndex];
                        // The variable is reused here: it now holds the vertex index in the floor
                        // polygon, not a floor index.
                        floorIndex = IndexFromPolyLocationName(PM, MyPolygon, MySpace.LocationName);
                        // Subtracting 180 turns the edge azimuth into the space's base azimuth.
                        // Only values above 360 are wrapped, so a result of exactly 360 or below 0
                        // stays as it is.
                        MySpace.BaseAzimuth = MyFloor.Azimuth + MyPolygon.Azimuth[floorIndex] - 180;
                        if (MySpace.BaseAzimuth > 360)
                        {
                            MySpace.BaseAzimuth -= 360;
                        }

                        myAzimuth = MyFloor.Azimuth;
                        myX = MyPolygon.Vertices[floorIndex].X;
                        myY = MyPolygon.Vertices[floorIndex].Y;
                        MySpace.XCoord = myX * DegCos(myAzimuth) + myY * DegSin(myAzimuth);
                        MySpace.YCoord = myY * DegCos(myAzimuth) - myX * DegSin(myAzimuth);

                    }
                    else if (floorCount > 0)
                    {
                        floorIndex = MySpace.ParentFloorIndex;
                        MyFloor = PM.INP.Floors[floorIndex];
                        MySpace.BaseAzimuth += MyFloor.Azimuth;
                        myAzimuth = MyFloor.Azimuth;
                        myX = MySpace.XCoord;
                        myY = MySpace.YCoord;
                        MySpace.XCoord = myX * DegCos(myAzimuth) + myY * DegSin(myAzimuth);
                        MySpace.YCoord = myY * DegCos(myAzimuth) - myX * DegSin(myAzimuth);
                    }
                }
            }

        }

        /// <summary>
        /// Works on a copy of the coordinates, because pruning overwrites the array. The polygon's
        /// own vertices stay intact. The last valid index is passed, not the count.
        /// </summary>
        public static float AreaFromComplexPoly(clsProjectManager PM, clsINPPolygon myPolygon)
        {
            // the area of a non-4-vertex polygon is done in a quasi-Excel-circular-reference
            // way; it is progressively pruning the polygon into triangles
            // and summing their areas. This circular sort of approach is necessary
            // because we haven't a clue what an INP polygon will look like, but
            // it will be based on a simplification of complex polygons, so any 'ear' that
            // might exist will do as the first triangle we prune off so we can carry 'around'
            // for another triangle.

            float[,] Poly = new float[myPolygon.Vertices.Count, 2];
            int myCount = myPolygon.Vertices.Count;

            for (int x = 0; x < myCount; x++)
            {
                Poly[x, 0] = myPolygon.Vertices[x].X;
                Poly[x, 1] = myPolygon.Vertices[x].Y;
            }

            return PlanAreaComplexShape(PM, Poly, myCount - 1);
        }

        /// <summary>
        /// Ear clipping: each pass removes one ear vertex and adds its triangle, until three
        /// vertices (indices 0 to 2) remain. A pentagon gives two pruned triangles plus the last
        /// one.
        /// </summary>
        public static float PlanAreaComplexShape(clsProjectManager PM, float[,] myPoly, int myArrayMax)
        {
            // calculates the area of a polygon by pruning the ears off.

            int vertexIndex;
            float myPolyArea = 0;
            float[] c1 = new float[2];
            float[] c2 = new float[2];
            float[] c3 = new float[2];
            bool isEar = false;

            while (myArrayMax > 2)
            {
                for (vertexIndex = 0; vertexIndex <= myArrayMax; vertexIndex++) // finds the first ear
                {
                    isEar = IsPolygonEar(PM, myPoly, vertexIndex, myArrayMax, false); // need to be able to break out of the for loop
                    if (isEar)
                    {
                        break;
                    }

                }

                if (isEar == false) // this should never happen because any polygon of more than three vertices must have an ear
                {
                    ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1081");
                }

                // The neighbours wrap around, so index 0 pairs with the last vertex.
                c2[0] = myPoly[vertexIndex, 0];
                c2[1] = myPoly[vertexIndex, 1];

                if (vertexIndex == 0)
                {
                    c1[0] = myPoly[myArrayMax, 0];
                    c1[1] = myPoly[myArrayMax, 1];
                }
                else
                {
                    c1[0] = myPoly[vertexIndex - 1, 0];
                    c1[1] = myPoly[vertexIndex - 1, 1];
                }

                if (vertexIndex == myArrayMax)
                {
                    c3[0] = myPoly[0, 0];
                    c3[1] = myPoly[0, 1];
                }
                else
                {
                    c3[0] = myPoly[vertexIndex + 1, 0];
                    c3[1] = myPoly[vertexIndex + 1, 1];
                }

                myPolyArea += TriangleAreaFromCoords(c1, c2, c3);


                // prune the vertex off
                for (int j = vertexIndex; j < myArrayMax; j++)
                {
                    myPoly[j, 0] = myPoly[j + 1, 0];
                    myPoly[j, 1] = myPoly[j + 1, 1];
                }

                myArrayMax--;
            }

            // after pruning we will end up with a triangle that won't have a
            // vertex outside it.
            c1[0] = myPoly[0, 0];
            c1[1] = myPoly[0, 1];
            c2[0] = myPoly[1, 0];
            c2[1] = myPoly[1, 1];
            c3[0] = myPoly[2, 0];
            c3[1] = myPoly[2, 1];
            myPolyArea += TriangleAreaFromCoords(c1, c2, c3);
            if (myPolyArea <= 0)
            {
                ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1082");
            }

            return myPolyArea;
        }

        public static float TriangleAreaFromCoords(float[] c1, float[] c2, float[] c3)
        {

            float p1 = c1[0] * (c2[1] - c3[1]);
            float p2 = c2[0] * (c3[1] - c1[1]);
            float p3 = c3[0] * (c1[1] - c2[1]);
            float area = (float)0.5 * (p1 + p2 + p3);

            if (-area > area)
            {
                return -area;
            }
            else
            {
                return area;
            }

        }

        /// <summary>
        /// Returns {a, b, 0} for y = a x + b, or {k, 0, 1} for the vertical line x = k. For
        /// example, (0,1) and (2,5) give {2, 1, 0}.
        /// </summary>
        public static float[] LineEquationFromPoints(float[] v1, float[] v2)
        {
            // returns a and b in y = ax + b, a vertical line is also coded
            // for a vertical line a holds the x value of the line (x = k)

            float myTop, myBottom, myM, myB, myTrig;
            myTop = v2[1] - v1[1];
            myBottom = v2[0] - v1[0];

            if (myBottom == 0) // vertical line need to use the x = k condition
            {
                myTrig = 1;
                myM = v1[0];
                myB = 0;
            }
            else
            {
                myTrig = 0;

                if (myTop == 0) // need to prevent really small numbers falling down this hole, 
                {
                    myM = 0;
                }
                else
                {
                    myM = myTop / myBottom;
                }

                myB = v1[1] - myM * v1[0];
            }

            return new float[] { myM, myB, myTrig };
        }

        /// <summary>
        /// Only a turn with a negative heading change is accepted as an ear, so the polygon is
        /// expected to run in the direction where convex corners turn that way. Collinear or
        /// doubled-back corners count as ears so that they are pruned.
        /// </summary>
        public static bool IsPolygonEar(clsProjectManager PM, float[,] myPol, int myVertNo, int maxVertNo, bool allowTouching)
        {
            // assumes the polygon is not self-touching or intersecting
            // finds out if the vertex number is an ear, i.e. the previous, this and next
            // vertexes form a concave angle and no other vertex is within the triangle formed
            // hence no portion of the polygon formed by the 3 vertices will be outside the polygon
            // allowTouching determines if any other point can touch the outline of the triangle

            float[] c1 = new float[2];
            float[] c2 = new float[2];
            float[] c3 = new float[2];

            float angle;
            int x, j, pos1, pos2, pos3;
            bool tripped;
            int lowlim, hilim;

            if (myVertNo == 0)
            {
                c1[0] = myPol[maxVertNo, 0];
                c1[1] = myPol[maxVertNo, 1];
            }
            else
            {
                c1[0] = myPol[myVertNo - 1, 0];
                c1[1] = myPol[myVertNo - 1, 1];
            }

            c2[0] = myPol[myVertNo, 0];
            c2[1] = myPol[myVertNo, 1];

            if (myVertNo == maxVertNo)
            {
                c3[0] = myPol[0, 0];
                c3[1] = myPol[0, 1];
            }
            else
            {
                c3[0] = myPol[myVertNo + 1, 0];
                c3[1] = myPol[myVertNo + 1, 1];
            }


            angle = GetLineHeading(PM, c2, c3) - GetLineHeading(PM, c1, c2); // find left turning angle vertex2 to vertex3 - vertex1 to vertex2

            // The heading difference is wrapped into -180 to 180, so a turn from 350 to 10 is +20
            // and not -340.
            if (angle > 180)
            {
                angle -= 360;
            }

            if (angle < -180)
            {
                angle += 360;
            }

            if (angle == -180 | angle == 0 | angle == 180) // got a very pointy triangle or a hole, pointy triangles or little holes are potential problems
            {
                return true;
            }
            else if (angle > 0)
            {
                return false;
            }

            // we have a concave angle, now check that none of the other vertices lies inside the triangle
            var l1 = LineEquationFromPoints(c1, c2);
            // These record which side of each edge the opposite corner lies on. A point inside the
            // triangle lies on the same side of all three edges.
            int p1 = CompareCoordToLine(l1, c3[0], c3[1]); // returns 2 if on the line, 1 above, 3 below
            var l2 = LineEquationFromPoints(c2, c3);
            int p2 = CompareCoordToLine(l2, c1[0], c1[1]);
            var l3 = LineEquationFromPoints(c3, c1);
            int p3 = CompareCoordToLine(l3, c2[0], c2[1]);

            if (myVertNo == 0)
            {
                lowlim = maxVertNo;
                j = myVertNo;
                hilim = myVertNo + 1;
            }
            else if (myVertNo == maxVertNo)
            {
                lowlim = maxVertNo - 1;
                j = maxVertNo;
                hilim = 0;
            }
            else
            {
                lowlim = myVertNo - 1;
                j = myVertNo;
                hilim = myVertNo + 1;
            }

            // Only the three triangle corners are skipped, including the wrap at both ends.
            for (x = 0; x <= maxVertNo; x++) // go around polygon checking point position with respect to the others
                if (x != lowlim & x != j & x != hilim) // must exclude the points that are part or represent the triangle
                {
                    pos1 = CompareCoordToLine(l1, myPol[x, 0], myPol[x, 1]); // returns 2 if on the line, 1 above, 3 below
                    pos2 = CompareCoordToLine(l2, myPol[x, 0], myPol[x, 1]);
                    pos3 = CompareCoordToLine(l3, myPol[x, 0], myPol[x, 1]);
                    tripped = false;
                    // A point counts as outside when it lies on the other side of any edge. A
                    // point on an edge counts as inside unless allowTouching is true. One point
                    // that is not outside rejects the ear.
                    if (p1 != pos1 && pos1 != 2 | allowTouching)
                    {
                        tripped = true;
                    }
                    else if (p2 != pos2 && pos2 != 2 | allowTouching)
                    {
                        tripped = true;
                    }
                    else if (p3 != pos3 && pos3 != 2 | allowTouching)
                    {
                        tripped = true;
                    }

                    if (tripped == false)
                    {
                        return false; // someone invaded the potential area
                    }
                }

            return true; // no-one invading the potential end of the triangle
        }

        /// <summary>
        /// The heading is measured clockwise from +y: +y is 0, +x is 90, -y is 180 and -x is 270.
        /// For example, a step of (1,-1) gives 90 + 45 = 135.
        /// </summary>
        public static float GetLineHeading(clsProjectManager PM, float[] Point1, float[] Point2)
        {
            float myDeltaX = Point2[0] - Point1[0];
            float myDeltaY = Point2[1] - Point1[1];

            if (myDeltaX == 0)
            {
                if (myDeltaY > 0)
                {
                    return 0;
                }
                else if (myDeltaY < 0)
                {
                    return (float)180;
                }
                else
                {
                    ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1083");
                }
            }

            if (myDeltaY == 0)
            {
                if (myDeltaX > 0)
                {
                    return (float)90;
                }
                else
                {
                    return (float)270;
                }
            }

            float myAzimuth = 0;
            if (myDeltaX > 0 & myDeltaY > 0)
            {
                myAzimuth = DegArcTan(myDeltaX / myDeltaY);
            }
            else if (myDeltaX > 0 & myDeltaY < 0)
            {
                myAzimuth = (float)90 + DegArcTan(0 - myDeltaY / myDeltaX);
            }
            else if (myDeltaX < 0 & myDeltaY < 0)
            {
                myAzimuth = (float)180 + DegArcTan(myDeltaX / myDeltaY);
            }
            else if (myDeltaX < 0 & myDeltaY > 0)
            {
                myAzimuth = (float)270 + DegArcTan(0 - myDeltaY / myDeltaX);
            }
            return myAzimuth;
        }

        /// <summary>
        /// All comparisons are exact float equality. For a vertical line, points to the left of it
        /// count as "above".
        /// </summary>
        public static int CompareCoordToLine(float[] myEq, float myX, float myY)
        {
            // returns 2 if point is on the line, 1 if above it, 3 if below it, accounting for vertical lines
            // note that y is up and screen probably reverses that
            if (myEq[2] == 1) // is a vertical line
            {
                if (myX == myEq[0])
                {
                    return 2;
                }
                else if (myX < myEq[0])
                {
                    return 1;
                }
                else
                {
                    return 3;
                }
            }
            else if (myEq[0] * myX + myEq[1] == myY)
            {
                return 2;
            }
            else if (myEq[0] * myX + myEq[1] > myY)
            {
                return 1;
            }
            else
            {
                return 3;
            }
        }

        /// <summary>
        /// For a surface without its own polygon name, the space index is copied, so
        /// SpacePolygonNamesToIndices must run first. A name that is not found leaves -1.
        /// </summary>
        public static void SurfacesFindPolygonIndices(clsProjectManager PM) // this does not set the base azimuth
        {
            for (int i = 0; i < PM.INP.Surfaces.Count; i++)
            {
                if (PM.INP.Surfaces[i].UsePolygon)
                {
                    if (!string.IsNullOrEmpty(PM.INP.Surfaces[i].PolygonName)) // has its own polygon
                    {
                        PM.INP.Surfaces[i].PolygonIndex = PolygonIndexFromName(PM, PM.INP.Surfaces[i].PolygonName);
                    }
                    else // uses its spaces' polygon
                    {
                        PM.INP.Surfaces[i].PolygonIndex = PM.INP.Surfaces[i].ParentSpace(PM).PolygonIndex;
                    }
                }
            }

        }

        /// <summary>
        /// Keeps the first vertex and reverses the rest, so A,B,C,D becomes A,D,C,B and the same
        /// start point is kept. Only X and Y are copied; vertex names are not.
        /// </summary>
        public static clsINPPolygon ReverseCopyPolygon(clsINPPolygon oldPoly)
        {
            // Makes a reversed polygon from an existing polygon
            // used for DominoSurfaces which have exterior surfaces named back, right, front & left
            clsINPPolygon newPoly = new clsINPPolygon();

            int vertexCount = oldPoly.Vertices.Count - 1;
            newPoly.Name = oldPoly.Name + "_reverseCopy";
            clsINPVertex v = new clsINPVertex();
            v.X = oldPoly.Vertices[0].X;
            v.Y = oldPoly.Vertices[0].Y;
            newPoly.Vertices.Add(v);
            for (int i = 1; i <= vertexCount; i++)
            {
                v = new clsINPVertex();
                v.X = oldPoly.Vertices[vertexCount - i + 1].X;
                v.Y = oldPoly.Vertices[vertexCount - i + 1].Y;
                newPoly.Vertices.Add(v);
            }

            return newPoly;
        }
    }

}
