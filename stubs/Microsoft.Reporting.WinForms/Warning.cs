// Stand-in for the report viewer: a rendering warning (the plain renderer raises none).
namespace Microsoft.Reporting.WinForms
{
    public sealed class Warning
    {
        public string Code { get; set; }
        public string Message { get; set; }
    }
}
