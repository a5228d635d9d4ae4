// Stand-in for the report generator: reads a Normal CBDM calculation of a 3D model into result rows (one per calculation).
using System.Collections.Generic;

namespace CYDAFEN.ReportGenerator
{
    public class objNormalCBDMCalc
    {
        public objNormalCBDMCalc(object calculation, object t3dDocument)
        {
            results = new List<objNormalCBDMResult>();
            if (calculation != null) results.Add(new objNormalCBDMResult(calculation, t3dDocument));
        }

        public List<objNormalCBDMResult> results;
    }
}
