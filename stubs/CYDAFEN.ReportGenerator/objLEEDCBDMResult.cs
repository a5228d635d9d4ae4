// Stand-in for the report generator: a result row of a LEED CBDM calculation.
namespace CYDAFEN.ReportGenerator
{
    public class objLEEDCBDMResult : objCBDMCalcResult
    {
        public objLEEDCBDMResult(object calculation, object t3dDocument) : base(calculation, t3dDocument) { }
    }
}
