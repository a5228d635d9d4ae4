// Stand-in for the report generator: reads a LEED CBDM calculation of a 3D model into result rows (one per calculation).
using System.Collections.Generic;

namespace CYDAFEN.ReportGenerator
{
    public class objLEEDCBDMCalc
    {
        public objLEEDCBDMCalc(object calculation, object t3dDocument)
        {
            results = new List<objLEEDCBDMResult>();
            if (calculation != null) results.Add(new objLEEDCBDMResult(calculation, t3dDocument));
        }

        public List<objLEEDCBDMResult> results;
    }
}
