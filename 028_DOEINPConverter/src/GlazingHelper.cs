namespace DOE_INP_Converter
{
    /// <summary>
    /// Helper class for ejecting glazing definitions
    /// </summary>
    public class GlazingHelper
    {
        /// <summary>
        /// The Tas3D window type created for this glazing
        /// </summary>
        public TAS3D.window WT { get; set; }
        /// <summary>
        /// The name based on paneName, in addition to width and frame information
        /// </summary>
        public string NameToExport { get; set; } = "Dummy Window Name";
        /// <summary>
        /// The Glazing Name in the .INP
        /// </summary>
        public string NamePaneINP { get; set; }

        /// <summary>
        /// Frame absorptivity
        /// </summary>
        public float FrameAbs { get; set; }

        /// <summary>
        /// Frame conductivity
        /// </summary>
        public float FrameCond { get; set; }

        /// <summary>
        /// Frame thickness in mM.
        /// </summary>
        public float FrameThicknessMM { get; set; } = 0;

        /// <summary>
        /// Whether the glazing is exposed
        /// </summary>
        public bool isExposed { get; set; }
        public bool checkExtInt { get; set; }

        /// <summary>
        /// Is a door
        /// </summary>
        public bool Door { get; set; }

        /// <summary>
        /// index of the shade constructions that TBD uses when there is a shade filled construction
        /// </summary>
        public int FeatureShadeIndex { get; set; }


        /// <summary>
        /// frameThickMM is expected in millimetres, and callers multiply the width in metres by
        /// 1000.
        /// </summary>
        public GlazingHelper(string paneName, float frameThickMM, float Abs, float Cond, bool exposed, bool doAHT, bool dr, int FSi)
        {
            NamePaneINP = paneName;
            FrameAbs = Abs;
            FrameCond = Cond;
            FrameThicknessMM = frameThickMM;
            isExposed = exposed;
            checkExtInt = doAHT;
            Door = dr;
            FeatureShadeIndex = FSi;
        }
        /// <summary>
        /// Pane names must match exactly. Numeric frame values match within a tolerance: 2.5 mm on
        /// thickness and 0.1 on absorptivity and conductivity. Because of the tolerance, matching
        /// is not transitive, so the order windows are processed in affects the grouping.
        /// </summary>
        public bool Match(GlazingHelper gh)
        {
            if (NamePaneINP != gh.NamePaneINP) { return false; }
            if (!modMisc.IsWithin(2.5f, FrameThicknessMM, gh.FrameThicknessMM)) { return false; }
            if (!modMisc.IsWithin(0.1f, FrameAbs, gh.FrameAbs)) { return false; }
            if (!modMisc.IsWithin(0.1f, FrameCond, gh.FrameCond)) { return false; }
            // Exposure only matters when this helper's checkExtInt is set, so a.Match(b) and
            // b.Match(a) can give different results.
            if (checkExtInt)      
            {
                if (isExposed != gh.isExposed) { return false; }
            }
            // Glazing with different feature shade indices is always kept separate, including -1
            // compared with a real index.
            if (FeatureShadeIndex != gh.FeatureShadeIndex) { return false; }
            return true;
        }

    }
}
