// Stand-in for the report generator: one row of the case report.
namespace CYDAFEN.ReportGenerator
{
    public class objCaseReport
    {
        public objCaseReport(string caseName, string value1, string value2, string value3, string value4, string value5, string value6)
        {
            CaseName = caseName;
            Value1 = value1;
            Value2 = value2;
            Value3 = value3;
            Value4 = value4;
            Value5 = value5;
            Value6 = value6;
        }

        public string CaseName { get; set; }
        public string Value1 { get; set; }
        public string Value2 { get; set; }
        public string Value3 { get; set; }
        public string Value4 { get; set; }
        public string Value5 { get; set; }
        public string Value6 { get; set; }
    }
}
