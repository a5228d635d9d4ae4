/*
 * A mutable 2D point whose rotate returns a new point turned by an angle in radians, leaving this
 * one unchanged.
 */
using System;

namespace DaylightAnalysis
{
    public class Point2D
    {
        private double xField;
        private double yField;

        public Point2D(double x, double y)
        {
            xField = x;
            yField = y;
        }

        public double X { get { return xField; } set { xField = value; } }
        public double Y { get { return yField; } set { yField = value; } }

        /// <summary>
        /// A positive angle turns the point clockwise: (1, 0) at π/2 gives (0, -1), and the
        /// 6-decimal rounding removes the tiny cosine.
        /// </summary>
        public Point2D rotate(double angle)
        {
            double nx = Math.Round(this.xField * Math.Cos(angle) + this.yField * Math.Sin(angle),6);
            double ny = Math.Round(-this.xField * Math.Sin(angle) + this.yField * Math.Cos(angle),6);

            return new Point2D(nx, ny);
        }
    }
}
