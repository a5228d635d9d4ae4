/*
 * Stores a named plan outline as an ordered list of named vertices, with azimuth and width lists
 * that are only created here. AddVertex appends one point, and WallCoords copies the points, in
 * the order they were added, into a 2-by-N array.
 */
using System.Collections.Generic;

namespace DOE_INP_Converter.Classes
{
    public class clsINPPolygon
    {
        public string Name
        {
            get;
            set;
        }

        public List<float> Azimuth { get; }

        public float PlanArea
        {
            get;
            set;
        }

        public List<clsINPVertex> Vertices { get; }

        public List<float> Width { get; }

        public clsINPPolygon()
        {
            Azimuth = new List<float>();
            Vertices = new List<clsINPVertex>();
            Width = new List<float>();
        }

        public void AddVertex(float x, float y, string name)
        {
            clsINPVertex v = new clsINPVertex();
            v.Name = name;
            v.AddCoord(x, y);
            Vertices.Add(v);
        }

        /// <summary>
        /// Row 0 holds X and row 1 holds Y; an empty polygon gives a 2-by-0 array.
        /// </summary>
        public float[,] WallCoords()
        {
            float[,] coords = new float[2, Vertices.Count];

            for (int i = 0; i < Vertices.Count; i++)
            {
                coords[0, i] = Vertices[i].X;
                coords[1, i] = Vertices[i].Y;
            }

            return coords;
        }
    }
}
