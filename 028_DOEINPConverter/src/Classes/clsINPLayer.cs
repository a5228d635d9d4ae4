using System.Collections.Generic;

namespace DOE_INP_Converter.Classes
{
    /// <summary>
    /// Ordered material stack; the three lists are parallel and must keep the same length.
    /// </summary>
    public class clsINPLayer
    {
        public string Name { get; set; }
        public List<int> MaterialIndex { get; }                             // Index to material, for arrays of materials, etc.
        public List<string> MaterialName { get; }                           // Name of material referenced, in order
        public List<float> Thicknesses { get; }                             // Thicknesses (M) of materials if not the default

        public clsINPLayer()
        {
            MaterialIndex = new List<int>();
            MaterialName = new List<string>();
            Thicknesses = new List<float>();
        }

        public float TotalThicknessM(clsProjectManager PM)
        {
            float R = 0f;
            for (int i = 0; i < MaterialName.Count; i++)
            {
                // A negative thickness means use the material's own default. Example: entries 0.1
                // and -1, where the material thickness is 0.05, give a total of 0.15.
                if (Thicknesses[i] >= 0)
                    R += Thicknesses[i];
                else
                    R += PM.INP.Materials[MaterialIndex[i]].Thickness;
            }
            return R;
        }
    }
}
