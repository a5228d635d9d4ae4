// Stand-in for the report viewer: the data sources of a report, reachable by position or name.
using System.Collections.ObjectModel;

namespace Microsoft.Reporting.WinForms
{
    public sealed class ReportDataSourceCollection : Collection<ReportDataSource>
    {
        public ReportDataSource this[string name]
        {
            get
            {
                foreach (ReportDataSource ds in this)
                    if (string.Equals(ds.Name, name, System.StringComparison.OrdinalIgnoreCase)) return ds;
                return null;
            }
        }
    }
}
