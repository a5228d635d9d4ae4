// Stand-in for the report generator: which model a TBD is generated for.
namespace CYDAFEN.ReportGenerator
{
    public enum openMode
    {
        EXISTING,
        nightVent
    }
}
