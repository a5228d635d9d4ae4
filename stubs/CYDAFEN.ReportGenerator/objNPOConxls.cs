// Stand-in for the report generator: one construction row of the whole-project spreadsheet.
namespace CYDAFEN.ReportGenerator
{
    public class objNPOConxls
    {
        public objNPOConxls(string description)
        {
            Description = description;
        }
        public objNPOConxls(string description, string baselineName, string baselineDetail, string baselineUValue, string proposedName, string proposedDetail, string proposedUValue)
        {
            Description = description;
            BaselineName = baselineName;
            BaselineDetail = baselineDetail;
            BaselineUValue = baselineUValue;
            ProposedName = proposedName;
            ProposedDetail = proposedDetail;
            ProposedUValue = proposedUValue;
        }

        public string Description { get; set; }
        public string BaselineName { get; set; }
        public string BaselineDetail { get; set; }
        public string BaselineUValue { get; set; }
        public string ProposedName { get; set; }
        public string ProposedDetail { get; set; }
        public string ProposedUValue { get; set; }
    }
}
