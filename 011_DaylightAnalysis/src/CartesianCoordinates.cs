/*
 * Returns the direction from A to B in radians via Atan2, from -π to π.
 */
using System;

namespace DaylightAnalysis
{
    public static class CartesianCoordinates
    {
        public static double getAngleBetweenPoints(Point2D A, Point2D B)
        {
            double o = B.Y - A.Y;
            double a = B.X - A.X;
            return Math.Atan2(o, a);
        }
    }
}
