// Stand-in for the report generator: a result row of a Normal CBDM calculation.
namespace CYDAFEN.ReportGenerator
{
    public class objNormalCBDMResult : objCBDMCalcResult
    {
        public objNormalCBDMResult(object calculation, object t3dDocument) : base(calculation, t3dDocument) { }
    }
}
