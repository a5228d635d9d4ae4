/*
 * Models one window or door on a parent surface: frame, glass and shade settings, an outer and an
 * inner outline, and indices into the project's spaces, surfaces and glass lists. Each outline
 * keeps four X and four Y values but only two Z levels. The copy constructor, VerticalAdjust and
 * Tas3DInputArray all work on those fixed-size arrays. The lookup methods resolve the stored
 * indices through the project manager passed in.
 */
namespace DOE_INP_Converter.Classes
{
    public class clsINPWindow
    {
        public string Name { get; set; }
        public int DoorBEIndex { get; set; }
        public int DoorConstrIndex { get; set; }
        public string DoorConstrName { get; set; }
        public int FeatureShadeIndex { get; set; }
        public float FrameAbs { get; set; }
        public float FrameConductivity { get; set; }
        public float FrameWidth { get; set; }
        public int GlassBEIndex { get; set; }
        public string GlassBEName { get; set; }
        public int GlassTypeIndex { get; set; }
        public string GlassTypeName { get; set; }
        public bool HasFeatureShade { get; set; }
        public float Height { get; set; }
        public float[] InnerX { get; }
        public float[] InnerY { get; }
        public float[] InnerZ { get; }
        public bool IsDoor { get; set; }
        public float LeftFinDepth { get; set; }
        public float LeftFinOffset { get; set; }
        public float OverhangDepth { get; set; }
        public float OverhangOffset { get; set; }
        public float PaneArea { get; set; }
        public int ParentSpaceIndex { get; set; }
        public int ParentSurfaceIndex { get; set; }
        public float RightFinDepth { get; set; }
        public float RightFinOffset { get; set; }
        public float TotalArea { get; set; }
        public float Width { get; set; }
        public float[] X { get; }
        public float XCoord { get; set; }
        public float[] Y { get; }
        public float YCoord { get; set; }
        public float[] Z { get; }

        /// <summary>
        /// FrameAbs starts at 0.7 and FeatureShadeIndex at -1, and every coordinate array holds
        /// zeros.
        /// </summary>
        public clsINPWindow()
        {
            InnerX = new float[4];
            InnerY = new float[4];
            InnerZ = new float[2];
            X = new float[4];
            Y = new float[4];
            Z = new float[2];
            FrameAbs = 0.7f;
            FeatureShadeIndex = -1;
        }

        /// <summary>
        /// Name, XCoord, YCoord and the parent space and surface indices are not copied and keep
        /// their type defaults. The six coordinate arrays are new arrays filled element by element,
        /// so editing the copy leaves the source unchanged.
        /// </summary>
        public clsINPWindow(clsINPWindow toCopy)
        {
            DoorBEIndex = toCopy.DoorBEIndex;
            DoorConstrIndex = toCopy.DoorConstrIndex;
            DoorConstrName = toCopy.DoorConstrName;
            FeatureShadeIndex = toCopy.FeatureShadeIndex;
            FrameAbs = toCopy.FrameAbs;
            FrameConductivity = toCopy.FrameConductivity;
            FrameWidth = toCopy.FrameWidth;
            GlassBEIndex = toCopy.GlassBEIndex;
            GlassBEName = toCopy.GlassBEName;
            GlassTypeIndex = toCopy.GlassTypeIndex;
            GlassTypeName = toCopy.GlassTypeName;
            HasFeatureShade = toCopy.HasFeatureShade;
            Height = toCopy.Height;
            IsDoor = toCopy.IsDoor;
            LeftFinDepth = toCopy.LeftFinDepth;
            LeftFinOffset = toCopy.LeftFinOffset;
            OverhangDepth = toCopy.OverhangDepth;
            OverhangOffset = toCopy.OverhangOffset;
            PaneArea = toCopy.PaneArea;
            RightFinDepth = toCopy.RightFinDepth;
            RightFinOffset = toCopy.RightFinOffset;
            TotalArea = toCopy.TotalArea;
            Width = toCopy.Width;

            InnerX = new float[4];
            InnerY = new float[4];
            InnerZ = new float[2];
            X = new float[4];
            Y = new float[4];
            Z = new float[2];

            for (int i = 0; i < 4; i++)
            {
                InnerX[i] = toCopy.InnerX[i];
            }

            for (int i = 0; i < 4; i++)
            {
                InnerY[i] = toCopy.InnerY[i];
            }

            for (int i = 0; i < 2; i++)
            {
                InnerZ[i] = toCopy.InnerZ[i];
            }

            for (int i = 0; i < 4; i++)
            {
                X[i] = toCopy.X[i];
            }

            for (int i = 0; i < 4; i++)
            {
                Y[i] = toCopy.Y[i];
            }

            for (int i = 0; i < 2; i++)
            {
                Z[i] = toCopy.Z[i];
            }
        }

        /// <summary>
        /// Shifts both Z levels of the outer and inner outlines by Adjust; X and Y stay put.
        /// </summary>
        public void VerticalAdjust(float Adjust)
        {
            for (int c = 0; c < 2; c++)
            {
                Z[c] += Adjust;
                InnerZ[c] += Adjust;
            }
        }

        /// <summary>
        /// Points 0 and 1 take height Z[0], and points 2 and 3 take Z[1]. With Z values of 0 and 2,
        /// the four corners sit at heights 0, 0, 2 and 2.
        /// </summary>
        public double[,] Tas3DInputArray()
        {
            double[,] coords = new double[3, 4];

            for (int c = 0; c < 4; c++)
            {
                coords[0, c] = X[c];
                coords[1, c] = Y[c];
                coords[2, c] = Z[(c < 2 ? 0 : 1)];
            }

            return coords;
        }

        /// <summary>
        /// Both lookups index the project lists directly, so the stored indices must be valid for
        /// the project in use.
        /// </summary>
        public clsINPSpace ParentSpace(clsProjectManager PM)
        {
            return PM.INP.Spaces[ParentSpaceIndex];
        }

        public clsINPSurface ParentSurface(clsProjectManager PM)
        {
            return PM.INP.Surfaces[ParentSurfaceIndex];
        }

        /// <summary>
        /// Name and description both pass isExternal, the project's AdditionalHeatTransfer, and
        /// this window's FrameAbs and FrameConductivity to the matching modTBDFile routine.
        /// </summary>
        public string GenerateTasFrameName(clsProjectManager PM, bool isExternal)
        {
            return modTBDFile.GenerateTasFrameName(isExternal, PM.INP.AdditionalHeatTransfer, FrameAbs, FrameConductivity);
        }

        public string GenerateTasFrameDescription(clsProjectManager PM, bool isExternal)
        {
            return modTBDFile.GenerateTasFrameDescription(isExternal, PM.INP.AdditionalHeatTransfer, FrameAbs, FrameConductivity);
        }

        /// <summary>
        /// Doors report their door construction name; other windows report their glass type name.
        /// </summary>
        public string PaneNameForGlazingHelper()
        {
            if (IsDoor)
            {
                return DoorConstrName;
            }
            else
            {
                return GlassTypeName;
            }
        }

        /// <summary>
        /// Exposed only when the parent surface's type is ExteriorWall.
        /// </summary>
        public bool Exposed(clsProjectManager PM)
        {
            return ParentSurface(PM).SType == modEnums.SurfaceType.ExteriorWall;
        }

        /// <summary>
        /// Returns -1 when there is no feature shade. Otherwise it returns the FSIndex of the glass
        /// entry at GlassBEIndex, not the FeatureShadeIndex stored on this window.
        /// </summary>
        public int UsefulFeatureShadeIndex(clsProjectManager PM)
        {
            if (!HasFeatureShade)
            {
                return -1;
            }
            else
            {
                return PM.INP.GlassBEs[GlassBEIndex].FSIndex;
            }
        }
    }
}
