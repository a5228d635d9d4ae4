// Stand-in for the report generator's plan helper: the plan lines of a TBD zone's walls or windows.
using System;
using System.Collections;
using System.Collections.Generic;

namespace CYDAFEN.ReportGenerator
{
    public static class objTasPlanHelper
    {
        /// <summary>
        /// One line per room surface of the zone whose building element is of the asked kind
        /// (WALL: the TBD's wall element types, internal 1, external 2, underground 6 and curtain wall 16, and a
        /// vertical surface (inclination 90) whose element is of no type 0 or the null type 17, as one shared by both sides;
        /// WINDOW: glazing 12), from the two plan points of its face that lie farthest apart. The result is
        /// a list of the controls library's TasLine.
        /// </summary>
        public static dynamic FindSurfaces(object zone, object surfaceType)
        {
            Type lineType = Late.FindType("EDSL.Controls.TasDrawZones.TasLine");
            IList lines = (IList)Activator.CreateInstance(typeof(List<>).MakeGenericType(lineType ?? typeof(object)));
            if (zone == null) return lines;
            string wanted = Convert.ToString(surfaceType).ToUpperInvariant();
            for (int i = 0; ; i++)
            {
                object surface = Late.Call(zone, "GetSurface", i);
                if (surface == null) break;
                int beType = (int)Late.Number(Late.Get(Late.Get(surface, "buildingElement"), "BEType"));
                bool match = wanted == "WINDOW" ? beType == 12 : beType == 1 || beType == 2 || beType == 6 || beType == 16
                    || (beType == 0 || beType == 17) && Late.Number(Late.Get(surface, "inclination")) == 90;
                if (!match) continue;
                for (int j = 0; ; j++)
                {
                    object roomSurface = Late.Call(surface, "GetRoomSurface", j);
                    if (roomSurface == null) break;
                    object face = Late.Call(Late.Call(roomSurface, "GetPerimeter"), "GetFace");
                    List<double[]> pts = new List<double[]>();
                    for (int k = 0; face != null; k++)
                    {
                        object p = Late.Call(face, "GetPoint", k);
                        if (p == null) break;
                        pts.Add(new[] { Late.Number(Late.Get(p, "x")), Late.Number(Late.Get(p, "y")) });
                    }
                    double[] a = null, b = null;
                    double best = -1;
                    foreach (double[] p in pts)
                        foreach (double[] q in pts)
                        {
                            double d = (p[0] - q[0]) * (p[0] - q[0]) + (p[1] - q[1]) * (p[1] - q[1]);
                            if (d > best) { best = d; a = p; b = q; }
                        }
                    if (a == null || best <= 0) continue;
                    lines.Add(lineType == null ? (object)new[] { a[0], a[1], b[0], b[1] }
                        : Activator.CreateInstance(lineType, (float)a[0], (float)a[1], (float)b[0], (float)b[1]));
                }
            }
            return lines;
        }
    }
}
