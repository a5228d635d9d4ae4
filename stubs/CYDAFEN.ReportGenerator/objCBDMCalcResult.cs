// Stand-in for the report generator: one result row of a CBDM calculation (its name, type and model).
namespace CYDAFEN.ReportGenerator
{
    public class objCBDMCalcResult
    {
        public objCBDMCalcResult(object calculation, object t3dDocument)
        {
            CalculationName = Late.Text(Late.Get(calculation, "Name"));
            CalculationType = Late.Text(Late.Call(calculation, "GetKeyword", "CalculationType"));
            ModelFile = Late.Text(Late.Get(t3dDocument, "filePath"));
        }

        public string CalculationName { get; set; }
        public string CalculationType { get; set; }
        public string ModelFile { get; set; }
    }
}
