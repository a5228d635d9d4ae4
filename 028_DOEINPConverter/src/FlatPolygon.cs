/*
 * Stores a polygon as parallel X and Y lists that AddCoord, DropCoord and FillPoints keep the same
 * length. GetPoint wraps indices so neighbours can be read around the closing edge.
 * CutOffSimpleTwists walks four consecutive vertices at a time and, at the first window where
 * segment p1-p2 crosses p3-p4 according to modGeometry.LinesCross, moves the second vertex to the
 * crossing and removes the third.
 */
using System.Collections.Generic;

namespace DOE_INP_Converter
{
    public class FlatPolygon
    {
        /// <summary>
        /// Index i of X and Y together form vertex i, so every change must touch both lists.
        /// </summary>
        List<float> X = new List<float>();
        List<float> Y = new List<float>();

        public FlatPolygon()
        {

        }

        public bool AllowCoLocation()
        {
            return false;
        }

        public int NumVerts()
        {
            return X.Count;
        }

        public void AddCoord(float newX, float newY)
        {
            X.Add(newX);
            Y.Add(newY);
        }

        public void DropCoord(int Index)
        {
            X.RemoveAt(Index);
            Y.RemoveAt(Index);
        }

        /// <summary>
        /// Any index at or past the end maps to 0 and any negative index to the last vertex; with
        /// no vertices the lookup still throws.
        /// </summary>
        public float[] GetPoint(int Index)
        {
            if(Index >= X.Count)
            {
                Index = 0;
            }
            if (Index < 0)
            {
                Index = X.Count - 1;
            }
            return new float[] { X[Index], Y[Index] };
        }

        /// <summary>
        /// Reads a 2 by N array, row 0 as X and row 1 as Y, appending after any existing vertices.
        /// </summary>
        public void FillPoints(float[,] coords)
        {
            for (int a = 0; a <= coords.GetUpperBound(1); a++)
            {
                X.Add(coords[0, a]);
                Y.Add(coords[1, a]);
            }
        }

        public float[,] GetPointsArray()
        {
            float[,] Points = new float[2, X.Count];
            for (int a = 0; a < X.Count; a++)
            {
                Points[0, a] = X[a];
                Points[1, a] = Y[a];
            }
            return Points;
        }

        public bool CutOffSimpleTwists(Classes.clsProjectManager PM)
        {
            float[] p1 = new float[1];
            float[] p2 = new float[1];
            float[] p3 = new float[1];
            float[] p4 = new float[1];

            int NVerts = X.Count;
            for (int NV = 0; NV < NVerts; NV++)
            {
                if (NVerts < 3)
                    break;
                // For NV = 0 in a 5-vertex polygon the window is vertices 2, 3, 4, 0, so the
                // closing edge is checked too.
                int Indx = NV - 3;
                if (Indx < 0)
                    Indx = Indx + NVerts;
                p1 = GetPoint(Indx);

                Indx = NV - 2;
                if (Indx < 0)
                    Indx = Indx + NVerts;
                p2 = GetPoint(Indx);
                int SecondIndx = Indx;

                Indx = NV - 1;
                if (Indx < 0)
                    Indx = Indx + NVerts;
                p3 = GetPoint(Indx);
                int ThirdIndx = Indx;

                Indx = NV;
                if (Indx < 0)
                    Indx = Indx + NVerts;
                p4 = GetPoint(Indx);

                float IntersX = 0;
                float IntersY = 0;
                // Returning right after one removal keeps NVerts and the loop indices from going
                // stale.
                if (modGeometry.LinesCross(PM, p1, p2, p3, p4, ref IntersX, ref IntersY))
                {
                    X[SecondIndx] = IntersX;
                    Y[SecondIndx] = IntersY;
                    DropCoord(ThirdIndx);
                    return true;
                }
            }
            return false;
        }
    }


}
