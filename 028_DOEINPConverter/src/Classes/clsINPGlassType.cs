namespace DOE_INP_Converter.Classes
{
    /// <summary>
    /// Glazing build-up; the fixed arrays allow up to 4 panes and the 3 gaps between them.
    /// </summary>
    public class clsINPGlassType
    {
        public string Name { get; set; }
        public string[] GapGases { get; }
        public float[] GapWidths { get; }
        public float GlassConductance { get; set; }
        public string GlassTypeCode { get; set; }
        public string GTLibName { get; set; }                       // for identification in the TBD library
        public bool HasBeenSetUp { get; set; }                      // Has been referenced by Glass Windows and properly constructed
        public bool IsExposed { get; set; }                         // Is exposed - referenced by a glass window whose X Boundary is blank (exposed) -- used for finding U Value when exported
        public bool IsUsed { get; set; }
        public int NumPanes { get; set; }                           // Number of panes that make up the construction (0=placeholder: 1, 2, 3, 4)
        public string[] PaneCodes { get; }                          // used instead of piidx
        public int[] PaneIndices { get; }                           // Up to 4 panes that make up a construction -- for some reason DOE does not count nPanes as 1-4, but 0-3 so AddPane starts by incrementing
        public float[] PaneWidths { get; }
        public float ShadingCoef { get; set; }
        public modEnums.GlassTypeType GTType { get; set; }
        public float VisTrans { get; set; }                         // // Visible transmittance expressed as a fraction of the component [0.8]
        public float OutsideEmiss { get; set; }                     // Outside emissivity is always 0.84
        public bool IsPlaceholder { get; set; }                     // Is a placeholder construction - not parsed, not defined in TDL syntax (for .inp that have no glass constructions parsed)

        public clsINPGlassType()
        {
            GapGases = new string[3];           // 3 gaps max
            GapWidths = new float[3];
            PaneCodes = new string[4];          // 4 panes max
            PaneIndices = new int[4];
            PaneWidths = new float[4];
            GTType = modEnums.GlassTypeType.Unspecified;        // first unspecified
            VisTrans = -1f;                                     // to be ignored until reset
            OutsideEmiss = 0.84f;
            // "BLANK" marks an unused pane slot, so code reading PaneCodes can tell empty slots
            // from real codes.
            for (int i = 0; i < 4; i++)
                PaneCodes[i] = "BLANK";
        }
        
        /// <summary>
        /// Placeholders get a formatted name so they can be told apart from glass types that were
        /// parsed from the file.
        /// </summary>
        public string CorrectedNameForPlaceholder()
        {
            if (IsPlaceholder)
                return modMisc.FmtStr(DOE_INP_Converter.Properties.Strings.FMT_PlaceholderCons, Name);
            else
                return Name;
        }
    }
}
