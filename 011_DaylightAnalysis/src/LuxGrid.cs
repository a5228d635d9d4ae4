/*
 * Holds sample points as four parallel arrays (x, y, z and a lux value) and derives new grids or
 * statistics from them. rotate and sortByNearestToCoordinate each build a fresh grid through the
 * private constructor and carry a rotation angle along. getValAtCoordinate looks up a value by
 * exact x/y match, while calculateFractionLuxAbove and DaylightFactor summarise the values.
 * DaylightFactor also needs the optional external ground lux, which the six-argument constructor
 * or the ExternalGroundLux setter stores.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace DaylightAnalysis
{
    public class LuxGrid
    {
        protected double[] xGridField;
        protected double[] yGridField;
        protected double[] zGridField;
        protected double[] valGridField;
        private double rotationAngleField;
        protected double? externalGroundLuxField;

        public LuxGrid(double[] x, double[] y, double[] z, double[] luxVals)
        {
            // Only the lengths are checked. The arrays are stored by reference, so later changes
            // by the caller, or through X, Y, Z and V, alter this grid.
            if (x.Length != y.Length || x.Length != z.Length || x.Length != luxVals.Length)
            {
                throw new ArgumentException("X, Y, Z and V must be the same length when creating LuxGrids.");
            }
            this.xGridField = x;
            this.yGridField = y;
            this.zGridField = z;
            this.valGridField = luxVals;
        }

        public LuxGrid(double[] x, double[] y, double[] z, double[] luxVals, double rotationAngle, double externalGroundLux) : this(x, y, z, luxVals)
        {
            this.externalGroundLuxField = externalGroundLux;
            this.rotationAngleField = rotationAngle;
        }

        /// <summary>
        /// Leaves every array null, so rotate, the lookups and calculateFractionLuxAbove throw on
        /// such a grid.
        /// </summary>
        public LuxGrid()
        {
        }

        private LuxGrid(double[] x, double[] y, double[] z, double[] v, double rotationAngle) : this(x, y, z, v)
        {
            this.rotationAngleField = rotationAngle;
        }

        /// <summary>
        /// Rotates each point about the origin by angle, in radians, and rounds to six decimals:
        /// (1, 0) at π/2 gives (0, -1) rather than a tiny non-zero x. The z and value arrays are
        /// shared with the new grid, not copied, and the new grid records angle as given.
        /// </summary>
        public LuxGrid rotate(double angle)
        {
            double[] newXs = new double[this.xGridField.Length];
            double[] newYs = new double[this.xGridField.Length];

            for (int i = 0; i < xGridField.Length; i++)
            {
                newXs[i] = Math.Round(xGridField[i] * Math.Cos(angle) + yGridField[i] * Math.Sin(angle), 6);
                newYs[i] = Math.Round(-xGridField[i] * Math.Sin(angle) + yGridField[i] * Math.Cos(angle), 6);
            }

            return new LuxGrid(newXs, newYs, zGridField, valGridField, angle);
        }

        /// <summary>
        /// Uses exact floating-point equality with no tolerance, so a query must match a stored
        /// coordinate bit for bit. The first match wins, and null means no point matched.
        /// </summary>
        public double? getValAtCoordinate(double x, double y)
        {
            for (int i = 0; i < xGridField.Length; i++)
            {
                if (xGridField[i] == x && yGridField[i] == y)
                {
                    return valGridField[i];
                }
            }

            return null;
        }

        public LuxGrid sortByNearestToCoordinate(double x, double y)
        {
            double[] sortedXs = new double[xGridField.Length];
            double[] sortedYs = new double[xGridField.Length];
            double[] sortedZs = new double[xGridField.Length];
            double[] sortedLuxVals = new double[xGridField.Length];

            Dictionary<int, double> distances = new Dictionary<int, double>();
            for (int j = 0; j < xGridField.Length; j++)
            {
                // Squared distance orders points the same as true distance without a square root;
                // point (3, 4) from (0, 0) gets key 25.
                distances.Add(j, Math.Pow(xGridField[j] - x, 2) + Math.Pow(yGridField[j] - y, 2));
            }
            var newOrder = distances.OrderBy(pair => pair.Value);
            var count = 0;
            foreach (var pair in newOrder)
            {
                sortedXs[count] = xGridField[pair.Key];
                sortedYs[count] = yGridField[pair.Key];
                sortedZs[count] = zGridField[pair.Key];
                sortedLuxVals[count] = valGridField[pair.Key];
                count++;
            }

            // The rotation angle is kept; the external ground lux is not passed on.
            return new LuxGrid(sortedXs, sortedYs, sortedZs, sortedLuxVals, rotationAngleField);
        }

        /// <summary>
        /// Counts values strictly above lux, or at or above it when countEqualTo is true. For
        /// values 100, 200 and 300 with lux 200, that gives 1/3 or 2/3. An empty grid returns 0
        /// instead of dividing by zero.
        /// </summary>
        public double calculateFractionLuxAbove(double lux, bool countEqualTo)
        {
            int size = this.xGridField.Length;
            int overExceed = 0;
            for (int i = 0; i < xGridField.Length; i++)
            {
                if (!countEqualTo)
                {
                    if (valGridField[i] > lux)
                        overExceed += 1;
                }
                else
                {
                    if (valGridField[i] >= lux)
                        overExceed += 1;
                }
            }

            if (size == 0)
            {
                return 0;
            }
            return ((double)overExceed) / ((double)size);
        }

        public double calculateFractionLuxAbove(double lux)
        {
            return this.calculateFractionLuxAbove(lux, false);
        }

        public double[] X
        {
            get
            {
                return this.xGridField;
            }
        }

        public double[] Y
        {
            get
            {
                return this.yGridField;
            }
        }

        public double[] Z
        {
            get
            {
                return this.zGridField;
            }
        }

        public double[] V
        {
            get
            {
                return this.valGridField;
            }
        }

        public double RotationAngle
        {
            get
            {
                return this.rotationAngleField;
            }
        }

        /// <summary>
        /// Reads 0 when no value is stored, whereas DaylightFactor throws in that case.
        /// </summary>
        public virtual double ExternalGroundLux
        {
            get
            {
                if (this.externalGroundLuxField.HasValue)
                {
                    return this.externalGroundLuxField.Value;
                }
                return 0;
            }
            set
            {
                this.externalGroundLuxField = value;
            }
        }

        /// <summary>
        /// Mean of each value divided by the external ground lux, as a percentage: values 50 and
        /// 150 with 10000 give (0.005 + 0.015) / 2 × 100 = 1.0. An empty grid yields 0/0, which is
        /// NaN.
        /// </summary>
        public double DaylightFactor
        {
            get
            {
                if (!this.externalGroundLuxField.HasValue)
                {
                    throw new Exception("External ground lux not stored, so cannot calculate daylight factor");
                }
                double sumDaylight = 0;
                for (int i = 0; i < X.Count(); i++)
                {
                    sumDaylight += V[i] / externalGroundLuxField.Value;
                }
                return (sumDaylight / X.Count()) * 100;
            }
        }
    }


}
