/*
 * Adds a Z coordinate to Point2D and a tolerance test across all three axes.
 */
namespace DaylightAnalysis
{
    public class Point3D : Point2D
    {
        private double zField;

        public Point3D(double x, double y, double z) :
            base(x,y)
        {
            zField = z;
        }

        public double Z { get { return zField; } set { zField = value; } }

        /// <summary>
        /// Each axis must lie within the tolerance, bounds inclusive, so the test is a box rather
        /// than a sphere: with tolerance 0.01, (0,0,0) matches (0.01,0.01,0.01).
        /// </summary>
        public bool areEqual(Point3D point, double toleranceMeters)
        {
            if (point.X <= this.X + toleranceMeters && point.X >= this.X - toleranceMeters &&
                point.Y <= this.Y + toleranceMeters && point.Y >= this.Y - toleranceMeters &&
                point.Z <= this.Z + toleranceMeters && point.Z >= this.Z - toleranceMeters)
            {
                return true;
            }
            return false;
        }
    }
}
