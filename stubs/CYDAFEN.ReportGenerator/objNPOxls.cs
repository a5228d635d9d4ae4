// Stand-in for the report generator: one row of the whole-project spreadsheet: section, description, baseline and proposed values.
namespace CYDAFEN.ReportGenerator
{
    public class objNPOxls
    {
        public objNPOxls(string section, string description)
        {
            Section = section;
            Description = description;
        }
        public objNPOxls(string section, string description, string baseline, string proposed)
        {
            Section = section;
            Description = description;
            Baseline = baseline;
            Proposed = proposed;
        }

        public string Section { get; set; }
        public string Description { get; set; }
        public string Baseline { get; set; }
        public string Proposed { get; set; }
    }
}
