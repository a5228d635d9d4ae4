/*
 * Turns a lux grid into points and rotates them by a given angle. It then drops the points within
 * a set distance of the lowest Y and sorts the rest into four Y bands of equal depth. For each
 * band, a loss property reports the share of points not above a target of ground lux divided by
 * 500. The single-argument constructor only copies points, so the banding and the target exist
 * only when the three-argument constructor runs.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace DaylightAnalysis
{
    public class EFZGrid
    {
        public EFZGrid(LuxGrid grid, double rotationAngle, double groundLux):this(grid)
        {
            double angle = rotationAngle;
            Console.WriteLine("ROTATION ANGLE: " + angle.ToString());
            this.groundLuxField = groundLux;
            // With groundLux 10000 the target is 20.
            this.EFZLuxTargetField = this.groundLuxField / 500d;
            
            // Points are changed in place rather than replaced, so updating them while enumerating
            // the list is allowed.
            List<EFZPoint>.Enumerator enm = this.pointsField.GetEnumerator();
            EFZPoint p;
            Point2D temp;
            while (enm.MoveNext())
            {
                p = enm.Current;
                // rotate rounds to 6 decimals, so every stored coordinate is 6-decimal rounded
                // from here on.
                temp = p.rotate(angle);
                p.X = temp.X;
                p.Y = temp.Y;
            }

            // discard points with Y < distance from window
            DiscardPointsNearWindow(0.28);
           
            // Identify range newMinY to newMaxY
            double newMinY = Double.MaxValue;
            // Double.MinValue is the most negative double, so any point replaces it.
            double newMaxY = Double.MinValue;
            foreach (EFZPoint p2 in this.pointsField)
            {
                if (p2.Y > newMaxY)
                {
                    newMaxY = p2.Y;
                }
                if (p2.Y < newMinY)
                {
                    newMinY = p2.Y;
                }
            }

            // Example: if Y spans 0.28 to 4.28 after discarding, dy is 4 and the bands end at 1.28
            // (Front), 2.28 (First), 3.28 (Second) and 4.28 (Makeweight).
            double dy = newMaxY - newMinY;

            foreach (EFZPoint p2 in this.pointsField)
            {
                if (p2.Y <= newMinY + (1.0 * dy) / 4.0)
                {
                    p2.TypeF = EFZZone.Front;
                }
                else if (p2.Y <= newMinY + (2.0 * dy) / 4.0)
                {
                    p2.TypeF = EFZZone.First;
                }
                else if (p2.Y <= newMinY + (3.0 * dy) / 4.0)
                {
                    p2.TypeF = EFZZone.Second;
                }
                else if (p2.Y <= Math.Round(newMinY + (4.0 * dy) / 4.0,6))
                {
                    p2.TypeF = EFZZone.Makeweight;
                }
                else {
                    throw new Exception("A point is outside the minY to maxY range.");
                }
            }

        }
        private List<EFZPoint> pointsField = new List<EFZPoint>();
        /// <summary>
        /// Reads X, Y and V as parallel arrays, using X.Length as the count; TypeF stays null and
        /// the lux target stays 0.
        /// </summary>
        public EFZGrid(LuxGrid grid)
        {
            int i = 0;
            EFZPoint p;
            while (i < grid.X.Length)
            {
                p = new EFZPoint(grid.X[i], grid.Y[i]);
                p.V = grid.V[i];
                this.pointsField.Add(p);
                i++;
            }
        }

        public List<EFZPoint> Points { get { return this.pointsField; } }

        /// <summary>
        /// An empty band gives 0/0 in calcFractionAboveLux, which is NaN, so the loss is NaN too;
        /// after the single-argument constructor every band is empty.
        /// </summary>
        public double FrontLossFraction
        {
            get
            {
                return 1.0 - this.calcFractionAboveLux(EFZZone.Front, this.EFZLuxTargetField);
            }
        }
        public double FirstLossFraction
        {
            get
            {
                return 1.0 - this.calcFractionAboveLux(EFZZone.First, this.EFZLuxTargetField);
            }
        }
        public double SecondLossFraction
        {
            get
            {
                return 1.0 - this.calcFractionAboveLux(EFZZone.Second, this.EFZLuxTargetField);
            }
        }
        public double MakeweightLossFraction
        {
            get
            {
                return 1.0 - this.calcFractionAboveLux(EFZZone.Makeweight, this.EFZLuxTargetField);
            }
        }

        private void DiscardPointsNearWindow(double distanceMeters)
        {
            // measuring the minX and minY
            double minX = this.pointsField.OrderBy(x => x.X).ElementAt(0).X;
            // Sorting finds the minimum, and an empty point list makes ElementAt throw
            // ArgumentOutOfRangeException.
            double minY = this.pointsField.OrderBy(x => x.Y).ElementAt(0).Y;
            double maxX = this.pointsField.OrderByDescending(x => x.X).ElementAt(0).X;
            double maxY = this.pointsField.OrderByDescending(x => x.X).ElementAt(0).Y;

            if (maxY < minY || maxX < minX)
            {
                throw new Exception("Problem determining dimensions of grid.");
            }

            // The cutoff is minY plus the distance: with minY 0 and distance 0.28, a point at 0.27
            // is removed and one at 0.28 stays.
            double multiplier = minY + distanceMeters;
            List<EFZPoint> pointsToRemove = new List<EFZPoint>();
            foreach (EFZPoint p in this.pointsField)
            {
                if (p.Y < multiplier)
                {
                    pointsToRemove.Add(p);
                }
            }

            while (pointsToRemove.Count > 0)
            {
                this.pointsField.Remove(pointsToRemove[0]);
                pointsToRemove.RemoveAt(0);
            }

        }

        public double groundLux
        {
            get
            {
                return this.groundLuxField;
            }
        }

        /// <summary>
        /// Only points of the given band are counted, and only values strictly above target count
        /// as above.
        /// </summary>
        private double calcFractionAboveLux(EFZZone type, double target)
        {
            int total = 0;
            int above = 0;
            double val;

            foreach (EFZPoint p in this.pointsField)
            {
                val = p.V;
                if (p.TypeF == type)
                {
                    if (val > target)
                    {
                        above++;
                    }
                    total++;
                }
            }
            return (double)above / (double)total;
        }
        private double groundLuxField;
        private double EFZLuxTargetField;

        /// <summary>
        /// Matches by exact equality on the stored, rotated and rounded coordinates, returning the
        /// first hit or null.
        /// </summary>
        public double? getValueAtCoordinate(double x, double y)
        {
            foreach (EFZPoint p in this.pointsField)
            {
                if (p.X == x && p.Y == y)
                {
                    return p.V;
                }
            }
            return null;
        }
    }
}
