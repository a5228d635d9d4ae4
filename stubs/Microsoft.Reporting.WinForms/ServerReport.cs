// Stand-in for the report viewer: a server report's settings (nothing is fetched from a server).
namespace Microsoft.Reporting.WinForms
{
    public sealed class ServerReport
    {
        public string BearerToken { get; set; }
    }
}
