// Stand-in for the report generator: a zone surface row of the CBDM report.
namespace CYDAFEN.ReportGenerator
{
    public class objZoneSurfaceProperties
    {
        public string ZoneName { get; set; }
        public string SurfaceName { get; set; }
    }
}
