/*
 * Plain record of one glass pane's solar and visible transmittance and reflectance, front and back
 * emissivity and conductivity, along with a name, ID and description; it has no behaviour.
 */
namespace DOE_INP_Converter.Classes
{
    public class clsINPPane
    {
        public string Description { get; set; }
        public string Name { get; set; }
        public float BackEmiss { get; set; }
        public float BackReflSol { get; set; }
        public float BackReflVis { get; set; }
        public float Conductivity { get; set; }
        public float Emiss { get; set; }
        public string ID { get; set; }
        public float ReflSol { get; set; }
        public float ReflVis { get; set; }
        public float TransSol { get; set; }
        public float TransVis { get; set; }

    }
}
